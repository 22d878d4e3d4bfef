' Parses KRC motion commands (SPLINE, SPL, SLIN, SCIRC, and a PTP carrying ARC and Pgno fields)
' from their fold text into mMovValues, then writes them back as fold start lines and child
' program lines of mSrcUnit. Each parse function replaces mMovValues with a fresh tMovDat and
' walks the row with one position counter through getNextPara, getNextLabel and getNumPara. It
' throws an Exception with a short message at the first unexpected token. Each create routine
' reads only mMovValues, so it must run after its parse function. It also copies the marker text
' between ";%" and a "1:" or "2:" tag from the current mSrcUnit.mStartLine, which must therefore
' already hold such a line. The SPL, SLIN, SCIRC and PTP creators clear and rebuild
' mSrcUnit.mSrcUnits, placing CD parameter lines before the motion line when CD was given.
Partial Public Class MovUnitKrc

    Public Function parseSplineRow(ByVal aRow As String) As Boolean
        'SPLINE H1 Vel=1.000 m/s CPDAT1 Tool[18]:F-Ausl1a [Base]
        'SPLINE H1 Vel=1.000 m/s CPDAT1 Tool[18]:F-Ausl1a[Base]:Base [aaa]
        Dim mItems() As String = aRow.Split(ControlChars.Cr)
        If mItems.Length > 1 Then
            aRow = mItems(0)
        End If

        ' A fresh tMovDat means no field from an earlier parse survives into this one.
        mMovValues = New tMovDat
        Dim mPos As Integer
        Dim mVal As String
        mPos = aRow.IndexOf("SPLINE")
        ' "SPLINE" counts as the command only within the first 20 characters. If it is not found,
        ' mPos is -1, movType stays unset, and the +6 below makes parsing start at index 5.
        If mPos >= 0 And mPos < 20 Then
            mMovValues.movType = "SPLINE"
        End If
        mPos = mPos + 6
        mVal = "" 'leer falls Fehler
        mVal = getNextPara(mPos, aRow)
        mMovValues.coord1 = mVal 'H1

        mVal = getNextLabel(mPos, aRow) 'Vel=
        If mVal <> "Vel=" Then Throw New Exception("'Vel=' expected")
        mPos = mPos + 1 'Zeiger auf nach 'Vel='
        mVal = getNumPara(mPos, aRow) '1.000
        ' The parsed number is discarded and the text itself is stored, so "1.000" is written back
        ' as "1.000", not "1".
        parseDouble(mVal, 0.001, 2) 'Wert prüfen
        mMovValues.vel = mVal
        mVal = getNextPara(mPos, aRow)
        If mVal <> "m/s" Then Throw New Exception("'m/s' expected")
        mVal = getNextPara(mPos, aRow) 'CPDAT1
        mMovValues.pdat = mVal

        ' Tool[ is searched in the whole row, not from mPos, so any tokens between pdat and Tool[
        ' are not checked.
        mPos = aRow.IndexOf("Tool[") '18]:F-Ausl1a
        If mPos = -1 Then Throw New Exception("'Tool[' expected")
        mPos = mPos + 5 '18]:F-Ausl1a
        mVal = getNumPara(mPos, aRow) '18
        parseInteger(mVal, 1, 16)
        mMovValues.toolno = mVal

        mVal = ""
        ' Skips any run of ']', ':' and ' ' after the tool number, wherever getNumPara left mPos.
        For mPos = mPos To aRow.Length - 1
            If Not ("]: ".Contains(aRow(mPos))) Then Exit For
        Next
        ' Collects the tool name up to a space or '['. For example, "Tool[18]:F-Ausl1a [Base]"
        ' gives "F-Ausl1a", and "Tool[18] Base[0]" gives "Base".
        For mPos = mPos To aRow.Length - 1
            If " [".Contains(aRow(mPos)) Then Exit For
            mVal = mVal & aRow(mPos)
        Next
        ' A result of "Base" means the row had no tool name and the scan ran into the Base[ block,
        ' so toolname stays empty.
        If mVal <> "Base" Then 'Base steht bei keinem Werkzeug
            mMovValues.toolname = mVal
        End If

        mPos = aRow.IndexOf("Base[")
        If mPos = -1 Then Throw New Exception("'Base[' erwartet")
        mPos = mPos + 5 '0]:MyBase1
        mVal = getNumPara(mPos, aRow) '0
        ' The upper bound comes from the main form's mMaxBase, so the allowed base range follows
        ' that setting.
        parseInteger(mVal, 0, mTextBox.mMainForm.mMaxBase)
        mMovValues.baseno = mVal

        ' After skipping ' ', ']' and ':', the character just before the cursor decides whether a
        ' name follows. "Base[0]:MyBase1" yields "MyBase1", while "Base[0] extTCP" leaves basename
        ' empty.
        For mPos = mPos To aRow.Length - 1
            If Not (" ]:".Contains(aRow(mPos))) Then Exit For
        Next '==":MybaseName"
        mVal = ""
        If aRow(mPos - 1) = ":" Then
            For mPos = mPos To aRow.Length - 1
                If aRow(mPos) = " " Then Exit For
                mVal = mVal & aRow(mPos)
            Next
        End If
        mMovValues.basename = mVal

        ' After the base block, only a single "extTCP" or nothing may follow.
        mVal = getNextPara(mPos, aRow) 'evtl. 'extTCP'
        If mVal <> "" Then
            If mVal <> "extTCP" Then Throw New Exception("'extTCP' or nothing expected")
            mMovValues.exttcp = "extTCP"
            mVal = getNextPara(mPos, aRow) 'nach 'extTCP' darf nichts mehr kommen
            If mVal <> "" Then Throw New Exception("Unexpected characters")
        End If

        Return True
    End Function

    Public Sub createSplineParaLine()
        Dim mRow As String
        ' Builds the KRL parameter line. All F-names come from coord1 and all L-names from pdat,
        ' so coord1 "H1" and vel "1.000" give "SPLINE WITH $VEL= SVEL_CP( 1.000), $TOOL= STOOL(
        ' FH1.TOOL_NO), ...".
        mRow = "SPLINE WITH $VEL= SVEL_CP( " & mMovValues.vel & "), $TOOL= STOOL( F" & mMovValues.coord1
        mRow = mRow & ".TOOL_NO), $BASE= SBASE( F" & mMovValues.coord1 & ".BASE_NO), $IPO_MODE= SIPO_MODE( F" & mMovValues.coord1 & ".IPO_FRAME), $LOAD= SLOAD( F" & mMovValues.coord1
        mRow = mRow & ".TOOL_NO), $ACC= SACC_CP( L" & mMovValues.pdat & "), $ORI_TYPE= SORI_TYP( L" & mMovValues.pdat & "), $CIRC_TYPE= SCIRC_TYP( L" & mMovValues.pdat & "), $JERK= SJERK( L" & mMovValues.pdat & ")"
        '";FOLD SPLINE H1 Vel=1.000 m/s CPDAT1 Tool[18]:F-Ausl1a [Base]%{NCO}x;%{PE}%MKUKATPBASIS,%CMOVE,%VPTP,%P 2:H1, 3:, 5:1.000, 7:1"
        '";FOLD SPLINE H1 Vel=1.000 m/s CPDAT1 Tool[18]:F-Ausl1a[Base]:Base [aaa]%{NCO}x;%{PE}%MKUKATPBASIS,%CMOVE,%VPTP,%P 2:H1, 3:, 5:1.000, 7:1"
        If mSrcUnit.mSrcUnits.Count > 0 Then
            Dim mSp1 As SrcUnitKrc = mSrcUnit.mSrcUnits(0) 'Spline1
            If mSp1.mSrcUnits.Count > 0 Then
                Dim mSp101 As SrcUnitKrc = mSp1.mSrcUnits(0)
                mSp101.mStartLine = mRow
            End If
        End If
    End Sub

    Public Sub createSplineStartLine()
        Dim mMarker As String
        ' Both ";%" and "2:" must be present, with ";%" first. Otherwise Substring gets a negative
        ' start or length and throws.
        Dim mL As Integer = mSrcUnit.mStartLine.IndexOf(";%")
        Dim mR As Integer = mSrcUnit.mStartLine.IndexOf("2:")
        mMarker = mSrcUnit.mStartLine.Substring(mL, mR - mL) 'Marker
        ' The start line is rebuilt from scratch; only the marker text is carried over.
        mSrcUnit.mStartLine = ";FOLD SPLINE "
        mSrcUnit.mStartLine &= mMovValues.coord1 & " Vel=" & mMovValues.vel & " m/s " & mMovValues.pdat
        mSrcUnit.mStartLine &= " Tool[" & mMovValues.toolno & "]"
        Dim mTo As String = getToolName(mMovValues.toolno)
        ' getToolName returning a single space means "no name", so only "Tool[n]" is written.
        Select Case mTo
            Case " "
            Case Else
                mSrcUnit.mStartLine &= ":" & mTo
        End Select

        mSrcUnit.mStartLine &= " Base[" & mMovValues.baseno & "]"
        Dim mBa As String = getBaseName(mMovValues.baseno)
        Select Case mBa
            Case " "
            Case Else
                mSrcUnit.mStartLine &= ":" & mBa
        End Select

        ' A space is always added here, even when exttcp is empty.
        mSrcUnit.mStartLine &= " " & mMovValues.exttcp
        ' The marker is put back in front of the new "2:" tag. For example, coord1 H1, vel 1.000
        ' and pdat CPDAT1 end with marker & "2:H1, 3:, 5:1.000, 7:CPDAT1".
        mSrcUnit.mStartLine &= mMarker & "2:" & mMovValues.coord1
        mSrcUnit.mStartLine &= ", 3:, 5:" & mMovValues.vel & ", 7:" & mMovValues.pdat
        ' The parameter line is rebuilt last, so it uses the same mMovValues as the fold line.
        createSplineParaLine()
    End Sub

    Public Function parseSplRow(ByVal aRow As String) As Boolean
        'SPL X2
        'SPL X2 CD
        'SPL H1
        'SPL H1 CD
        mMovValues = New tMovDat
        Dim mPos As Integer
        Dim mVal As String
        ' Same keyword rule as the SPLINE parser: the keyword must start within 20 characters,
        ' else parsing starts at index 2.
        mPos = aRow.IndexOf("SPL")
        If mPos >= 0 And mPos < 20 Then
            mMovValues.movType = "SPL"
        End If
        mPos = mPos + 3
        mVal = ""
        mVal = getNextPara(mPos, aRow)
        mMovValues.coord1 = mVal 'X2

        ' A second token is accepted only if it is exactly "CD"; anything else throws. Tokens
        ' after CD are not read.
        mVal = getNextPara(mPos, aRow) 'evtl. 'CD'
        If mVal <> "" Then
            If mVal = "CD" Then
                mMovValues.cd = mVal
            Else
                Throw New Exception("Unexpected characters")
            End If
        End If
        Return True
    End Function

    Public Sub createSplStartLine()
        Dim mMarker As String
        Dim mL As Integer = mSrcUnit.mStartLine.IndexOf(";%")
        ' The marker ends at "1:" because the rebuilt line carries its own "1:SPL" tag.
        Dim mR As Integer = mSrcUnit.mStartLine.IndexOf("1:")
        mMarker = mSrcUnit.mStartLine.Substring(mL, mR - mL) 'Marker
        ' For example, coord1 H1 with CD gives ";FOLD SPL H1 CD" & marker & "1:SPL 2:H1". Without
        ' CD, the space before the marker remains.
        mSrcUnit.mStartLine = ";FOLD SPL " & mMovValues.coord1 & " " & mMovValues.cd & mMarker & "1:SPL 2:" & mMovValues.coord1

        'StartLines C_Spline, C_Spline End
        Dim mTM As Integer = getTmNo()
        ' All earlier child lines are dropped. The new order is the CD parameter lines, then the
        ' motion line.
        mSrcUnit.mSrcUnits.Clear()
        If mMovValues.cd = "CD" Then
            ' -1 means no TM number yet. createTqmLines in the dat file is then called with mTM0,
            ' and its return value is used as the number.
            If mTM = -1 Then
                mTM = mTextBox.mDatFileKrc.createTqmLines(mTextBox.mMainForm.mTM0)
            End If
            mSrcUnit.mSrcUnits.AddRange(createCdParaLines(mTM))
        End If

        ' "X" is prefixed to coord1, so coord1 H1 gives "SPL XH1".
        Dim mCd1 As New SrcUnitKrc("SPL X" & mMovValues.coord1)
        mSrcUnit.mSrcUnits.Add(mCd1)
    End Sub

    Public Function parseSlinRow(ByVal aRow As String) As Boolean
        'SLIN X2
        'SLIN X2 CD
        'SLIN H1
        'SLIN H1 CD
        mMovValues = New tMovDat
        Dim mPos As Integer
        Dim mVal As String
        ' Same keyword rule as above; if "SLIN" is missing, parsing starts at index 3.
        mPos = aRow.IndexOf("SLIN")
        If mPos >= 0 And mPos < 20 Then
            mMovValues.movType = "SLIN"
        End If
        mPos = mPos + 4
        mVal = ""
        mVal = getNextPara(mPos, aRow)
        mMovValues.coord1 = mVal 'X2

        ' Only "CD" may follow the point; further tokens are not read.
        mVal = getNextPara(mPos, aRow) 'evtl. 'CD'
        If mVal <> "" Then
            If mVal = "CD" Then
                mMovValues.cd = mVal
            Else
                Throw New Exception("Unexpected characters")
            End If
        End If
        Return True
    End Function

    Public Sub createSlinStartLine()
        Dim mMarker As String
        Dim mL As Integer = mSrcUnit.mStartLine.IndexOf(";%")
        Dim mR As Integer = mSrcUnit.mStartLine.IndexOf("1:")
        mMarker = mSrcUnit.mStartLine.Substring(mL, mR - mL) 'Marker
        ' For example, coord1 H1 with CD gives ";FOLD SLIN H1 CD" & marker & "1:SLIN 2:H1".
        mSrcUnit.mStartLine = ";FOLD SLIN " & mMovValues.coord1 & " " & mMovValues.cd & mMarker & "1:SLIN 2:" & mMovValues.coord1

        'StartLines C_Spline, C_Spline End
        Dim mTM As Integer = getTmNo()
        mSrcUnit.mSrcUnits.Clear()
        If mMovValues.cd = "CD" Then
            If mTM = -1 Then
                mTM = mTextBox.mDatFileKrc.createTqmLines(mTextBox.mMainForm.mTM0)
            End If
            mSrcUnit.mSrcUnits.AddRange(createCdParaLines(mTM))
        End If

        ' Built after any CD lines, so the motion line is always the last child.
        Dim mCd1 As New SrcUnitKrc("SLIN X" & mMovValues.coord1)
        mSrcUnit.mSrcUnits.Add(mCd1)
    End Sub

    Public Function parseScircRow(ByVal aRow As String) As Boolean
        'SCIRC X2, X3
        'SCIRC X2, X3 CD
        'SCIRC H1, H2
        'SCIRC H1, H2 CD
        mMovValues = New tMovDat
        Dim mPos As Integer
        Dim mVal As String
        mPos = aRow.IndexOf("SCIRC")
        If mPos >= 0 And mPos < 20 Then
            mMovValues.movType = "SCIRC"
        End If
        mPos = mPos + 5
        mVal = ""
        mVal = getNextPara(mPos, aRow)
        mMovValues.coord1 = mVal 'X2

        ' SCIRC needs both points; an empty second token throws.
        mVal = getNextPara(mPos, aRow) 'X3, speichert aber durch , rein getrennt
        If mVal <> "" Then
            mMovValues.coord2 = mVal 'X3
        Else
            Throw New Exception("Second Point Expected")
        End If

        mVal = getNextPara(mPos, aRow) 'evtl. 'CD'
        If mVal <> "" Then
            If mVal = "CD" Then
                mMovValues.cd = mVal
            Else
                Throw New Exception("Unexpected characters")
            End If
        End If
        Return True
    End Function

    Public Sub createScircStartLine()
        Dim mMarker As String
        Dim mL As Integer = mSrcUnit.mStartLine.IndexOf(";%")
        Dim mR As Integer = mSrcUnit.mStartLine.IndexOf("1:")
        mMarker = mSrcUnit.mStartLine.Substring(mL, mR - mL) 'Marker 
        ' For example, coord1 H1, coord2 H2 and CD give ";FOLD SCIRC H1 H2 CD" & marker & "1:SCIRC
        ' 2:H1, 3:H2".
        mSrcUnit.mStartLine = ";FOLD SCIRC " & mMovValues.coord1 & " " & mMovValues.coord2 & " " & mMovValues.cd & mMarker & "1:SCIRC 2:" & mMovValues.coord1 & ", 3:" & mMovValues.coord2

        'StartLines C_Spline, C_Spline End
        Dim mTM As Integer = getTmNo()
        mSrcUnit.mSrcUnits.Clear()
        If mMovValues.cd = "CD" Then
            If mTM = -1 Then
                mTM = mTextBox.mDatFileKrc.createTqmLines(mTextBox.mMainForm.mTM0)
            End If
            mSrcUnit.mSrcUnits.AddRange(createCdParaLines(mTM))
        End If

        ' The result is "SCIRC XH1, XH2" for the example above.
        Dim mCd1 As New SrcUnitKrc("SCIRC X" & mMovValues.coord1 & ", X" & mMovValues.coord2)
        mSrcUnit.mSrcUnits.Add(mCd1)
    End Sub


    Public Function parsePtpA20Values(ByVal aRow As String) As Boolean
        'PTP H1 Vel= 10 % CPDAT1 ARC Pgno= 1 1 ; Tool[18]:F-Ausl1a [Base]
        'PTP H1 Vel= 10 % CPDAT1 ARC Pgno= 1 1 ; Tool[18]:F-Ausl1a [Base]:Base [aaa]
        'PTP H1 Vel= 10 % CPDAT1 ARC Pgno= 1 1 ; Tool[18]:F-Ausl1a[Base]:Base [aaa] extTCP
        'PTP H1 Vel= 10 % CPDAT1 ARC Pgno= 1 1 ; Tool[18]:F-Ausl1a[Base]:Base [aaa] CD
        '                       Pgno= .... | Tool[18]:F-Ausl1a [Base]:Base | EXTTCP |  CD

        mMovValues = New tMovDat
        Dim mPos As Integer
        Dim mVal As String
        mPos = aRow.IndexOf("PTP")
        If mPos >= 0 And mPos < 20 Then
            mMovValues.movType = "PTP"
        End If
        mPos = mPos + 3
        mVal = "" 'leer falls Fehler
        mVal = getNextPara(mPos, aRow)
        mMovValues.coord1 = mVal 'H1

        ' The position is saved so a token other than CONT is put back and read again as the Vel=
        ' label.
        Dim mAlt As Integer = mPos
        mVal = getNextPara(mPos, aRow) 'evtl. CONT
        If mVal = "CONT" Then 'nach X sollte C_PTP stehen
            mMovValues.cont = mVal
        Else
            mPos = mAlt
        End If

        mVal = getNextLabel(mPos, aRow) 'Vel=
        If mVal <> "Vel=" Then Throw New Exception("'Vel=' erwartet")
        mPos = mPos + 1 'Zeiger auf nach 'Vel='
        mVal = getNumPara(mPos, aRow) '10
        ' The velocity is a whole percentage from 1 to 100, stored as typed.
        parseInteger(mVal, 1, 100) 'Wert prüfen
        mMovValues.vel = mVal

        ' Skips spaces, then collects the run of '%' characters. Exactly one is required, so "%%"
        ' or a missing '%' throws.
        For mPos = mPos To aRow.Length - 1
            If aRow(mPos) <> " " Then Exit For
        Next
        mVal = ""
        For mPos = mPos To aRow.Length - 1
            If aRow(mPos) <> "%" Then Exit For
            mVal = mVal & aRow(mPos)
        Next '==" %"
        If mVal <> "%" Then Throw New Exception("'%' expected")

        mVal = getNextPara(mPos, aRow) 'evtl. 'CPDAT1' --> 'CPDAT1' oder getProgDatListe(dtpPdat)
        mMovValues.pdat = mVal
        mVal = getNextPara(mPos, aRow)
        ' Only ARC, ARC_ON or ARC_OFF are allowed, and CONT is allowed only with ARC. For example,
        ' "PTP H1 CONT Vel= 10 % CPDAT1 ARC_ON" throws.
        If mVal <> "ARC" And mVal <> "ARC_ON" And mVal <> "ARC_OFF" Then Throw New Exception("'ARC', 'ARC_ON', 'ARC_OFF' expected")
        If mMovValues.cont = "CONT" And mVal <> "ARC" Then Throw New Exception("'CONT' only with 'ARC'")
        mMovValues.arctyp = mVal
        mVal = getNextLabel(mPos, aRow) 'Pgno=
        If mVal <> "Pgno=" Then Throw New Exception("'Pgno=' expected")
        mPos = mPos + 1 'Zeiger auf nach 'Pgno='
        mVal = getNumPara(mPos, aRow) '1 'Wert prüfen
        ' The program number must be from 0 to 15.
        parseInteger(mVal, 0, 15) 'Wert prüfen
        mMovValues.prog = mVal
        mVal = getNextPara(mPos, aRow) '1 ";" stimmt nicht, kann aber gelöscht werden
        ' The weld set token after the program number is stored without any check.
        mMovValues.weldset = mVal
        mVal = getNextPara(mPos, aRow) 'Kommentar eventuell vorhanden 
        ' The next token becomes the comment unless it already belongs to the Tool block. Tool[ is
        ' then searched in the whole row anyway.
        If Not mVal.Contains("Tool") Then mMovValues.comment = mVal

        mPos = aRow.IndexOf("Tool[") 'oder in anderer Reihenfolge
        If mPos = -1 Then Throw New Exception("'Tool[' expected")
        mPos = mPos + 5 '18]:F-Ausl1a
        mVal = getNumPara(mPos, aRow) '18
        parseInteger(mVal, 1, 16)
        mMovValues.toolno = mVal

        mVal = ""
        For mPos = mPos To aRow.Length - 1
            If Not ("]: ".Contains(aRow(mPos))) Then Exit For
        Next
        For mPos = mPos To aRow.Length - 1
            If " [".Contains(aRow(mPos)) Then Exit For
            mVal = mVal & aRow(mPos)
        Next
        If mVal <> "Base" Then 'Base steht bei keinem Werkzeug
            mMovValues.toolname = mVal
        End If

        mPos = aRow.IndexOf("Base[")
        If mPos = -1 Then Throw New Exception("'Base[' expected")
        mPos = mPos + 5 '0]:MyBase1
        mVal = getNumPara(mPos, aRow) '0
        parseInteger(mVal, 0, mTextBox.mMainForm.mMaxBase)
        mMovValues.baseno = mVal

        For mPos = mPos To aRow.Length - 1
            If Not (" ]:".Contains(aRow(mPos))) Then Exit For
        Next '==":MybaseName"
        mVal = ""
        If aRow(mPos - 1) = ":" Then 'MyBase 
            For mPos = mPos To aRow.Length - 1
                If aRow(mPos) = " " Then Exit For
                mVal = mVal & aRow(mPos)
            Next
        End If
        mMovValues.basename = mVal

        mVal = getNextPara(mPos, aRow) 'evtl. 'extTCP'
        If mVal <> "" Then
            ' Accepted endings are nothing, "CD", "extTCP", or "extTCP CD"; CD must come after
            ' extTCP. After a lone CD, the rest of the row is not read.
            If mVal <> "extTCP" And mVal <> "CD" Then Throw New Exception("'extTCP' or 'CD' expected")
            If mVal = "CD" Then
                mMovValues.cd = "CD"
            ElseIf mVal = "extTCP" Then
                mMovValues.exttcp = "extTCP"
                mVal = getNextPara(mPos, aRow) 'nach extTCP kann auch CD stehen
                If mVal <> "" Then
                    If mVal <> "CD" Then Throw New Exception("'CD' expected")
                    mMovValues.cd = "CD"
                    mVal = getNextPara(mPos, aRow) 'nach 'CD' darf nichts mehr kommen
                    If mVal <> "" Then Throw New Exception("Unexpected characters")
                End If
            End If
        End If

        Return True
    End Function

    Public Sub createPtpA20StartLine()
        'PTP H1 Vel= 10 % CPDAT1 ARC Pgno= 1 1 ; Tool[18]:F-Ausl1a [Base]
        'PTP H1 Vel= 10 % CPDAT1 ARC Pgno= 1 1 ; Tool[18]:F-Ausl1a [Base]:Base [aaa]
        Dim mMarker As String
        Dim mL As Integer = mSrcUnit.mStartLine.IndexOf(";%")
        ' The marker ends where the "1:" tag starts.
        Dim mR As Integer = mSrcUnit.mStartLine.IndexOf("1:")
        mMarker = mSrcUnit.mStartLine.Substring(mL, mR - mL) 'Marker  ', 2:H2, 3:'
        mSrcUnit.mStartLine = ";FOLD PTP "
        mSrcUnit.mStartLine &= mMovValues.coord1
        mSrcUnit.mStartLine &= " " & mMovValues.cont
        ' Velocity, pdat, arc type, program, weld set and comment are written in parse order, with
        ' spaces even when a field is empty.
        mSrcUnit.mStartLine &= " Vel= " & mMovValues.vel & " % "
        mSrcUnit.mStartLine &= mMovValues.pdat & " " & mMovValues.arctyp
        mSrcUnit.mStartLine &= " Pgno= " & mMovValues.prog & " " & mMovValues.weldset & " " & mMovValues.comment
        mSrcUnit.mStartLine &= " Tool[" & mMovValues.toolno & "]"
        Dim mTo As String = getToolName(mMovValues.toolno)
        Select Case mTo
            Case " "
            Case Else
                mSrcUnit.mStartLine &= ":" & mTo
        End Select

        mSrcUnit.mStartLine &= " Base[" & mMovValues.baseno & "]"
        Dim mBa As String = getBaseName(mMovValues.baseno)
        Select Case mBa
            Case " "
            Case Else
                mSrcUnit.mStartLine &= ":" & mBa
        End Select

        mSrcUnit.mStartLine &= " " & mMovValues.exttcp
        ' CD is written only when set, whereas exttcp always adds a space before it.
        If mMovValues.cd = "CD" Then
            mSrcUnit.mStartLine &= " CD"
        End If

        '"'X48, A"-1", A"100", A"1", ,%CARC, A"1", A"1" '1:PTP 2:H1, 3:"
        Dim mLines() As String
        ' The marker is split on commas and needs at least five fields, or indexing field 4
        ' throws. Field 2 is replaced by "%C" plus the arc type, so ARC_OFF becomes "%CARC_OFF",
        ' and fields after index 4 are dropped.
        mLines = mMarker.Split(",")
        mSrcUnit.mStartLine &= mLines(0) & "," & mLines(1) & ",%C" & mMovValues.arctyp
        ' For example, H1, CONT, vel 10, CPDAT1, prog 1 and weld set 1 give " 1:PTP, 2:H1,
        ' 3:C_PTP, 5:10, 7:CPDAT1, 10:1, 11:1, 12:" plus the comment.
        mSrcUnit.mStartLine &= "," & mLines(3) & "," & mLines(4) & " 1:PTP, 2:" & mMovValues.coord1 & ", 3:"
        If mMovValues.cont = "CONT" Then
            mSrcUnit.mStartLine &= "C_PTP"
        End If
        mSrcUnit.mStartLine &= ", 5:" & mMovValues.vel & ", 7:" & mMovValues.pdat & ", 10:" & mMovValues.prog & ", 11:"
        mSrcUnit.mStartLine &= mMovValues.weldset & ", 12:" & mMovValues.comment

        ' As in the other creators, the TM number is read before the children are cleared.
        Dim mTM As Integer = getTmNo()
        mSrcUnit.mSrcUnits.Clear()

        ' The child order is $BWDSTART, PDAT_ACT, FDAT_ACT, BAS, then the optional CD lines, the
        ' PTP motion and the A20 call. The CD lines therefore sit between BAS and the motion.
        Dim mA20 As SrcUnitKrc
        mA20 = New SrcUnitKrc("$BWDSTART=FALSE")
        mSrcUnit.mSrcUnits.Add(mA20)
        ' The prefix is joined directly, so pdat CPDAT1 gives "PDAT_ACT=PCPDAT1" and coord1 H1
        ' gives "FDAT_ACT=FH1".
        mA20 = New SrcUnitKrc("PDAT_ACT=P" & mMovValues.pdat)
        mSrcUnit.mSrcUnits.Add(mA20)
        mA20 = New SrcUnitKrc("FDAT_ACT=F" & mMovValues.coord1)
        mSrcUnit.mSrcUnits.Add(mA20)
        mA20 = New SrcUnitKrc("BAS(#PTP_PARAMS," & mMovValues.vel & ")")
        mSrcUnit.mSrcUnits.Add(mA20)

        If mMovValues.cd = "CD" Then
            If mTM = -1 Then
                mTM = mTextBox.mDatFileKrc.createTqmLines(mTextBox.mMainForm.mTM0)
            End If
            mSrcUnit.mSrcUnits.AddRange(createCdParaLines(mTM))
        End If

        ' For example, coord1 H1 with CONT gives "PTP XH1 C_PTP".
        Dim mText As String = "PTP X" & mMovValues.coord1
        If mMovValues.cont = "CONT" Then
            mText = mText & " C_PTP"
        End If
        mA20 = New SrcUnitKrc(mText)
        mSrcUnit.mSrcUnits.Add(mA20)

        ' For example, weld set 1 and program 1 give "A20(ARC_ON,A1,MDEFAULT,1)".
        mText = "A20(ARC_ON,A" & mMovValues.weldset & ",MDEFAULT," & mMovValues.prog & ")"
        mA20 = New SrcUnitKrc(mText)
        mSrcUnit.mSrcUnits.Add(mA20)
    End Sub


End Class
