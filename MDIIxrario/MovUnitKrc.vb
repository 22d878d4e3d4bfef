' Classifies a fold-wrapped program line by testing its start line against an ordered list of
' regex patterns, and uses that class to read, refill and rebuild the fold's parameters. The
' constructor fixes the class once from the source unit's start line. getShortMovRow extracts the
' readable header between "FOLD" and ";%", parse turns it into mMovValues, and handleNewMov
' overlays suggested last values before createStartLine writes a new start line. Small scanners
' walk a row with a shared ByRef index, so calls can be chained left to right. Factory methods
' return a template source unit for each supported kind, and getDefaultMovSrcUnit picks one by
' type.
Option Explicit On
Imports System.Text.RegularExpressions

Partial Public Class MovUnitKrc
    ''' <summary>
    ''' Source unit whose start line drives classification and parsing; it stays Nothing when the
    ''' constructor receives Nothing, and getShortMovRow, getPoints and handleNewMov then cannot be
    ''' used.
    ''' </summary>
    Public mSrcUnit As SrcUnitKrc
    ''' <summary>
    ''' Holds the index that getMovType returned for the start line, read as a movTypes value by
    ''' every Select Case below; it keeps 0 if no source unit was given.
    ''' </summary>
    Public mMovType As Integer = 0
    ''' <summary>
    ''' Filled by parse and then overwritten field by field in handleNewMov before createStartLine
    ''' runs.
    ''' </summary>
    Public mMovValues As tMovDat = Nothing
    Public mSpsValues As New List(Of String)
    ''' <summary>
    ''' Read only by getToolName and getBaseName to reach the main form's name lists; child units
    ''' created in getShortMovRow get Nothing here.
    ''' </summary>
    Private mTextBox As FolgeTextBoxKrc
    Dim mOpenBrackets As Integer = 0
    ''' <summary>
    ''' Each pattern's array position is the type code, and getMovType returns the first match, so
    ''' the order decides which type wins when several patterns match.
    ''' </summary>
    Private mMovRxStrings As String()
    Public Sub New(ByVal aSrcUnit As SrcUnitKrc, ByVal aTextBox As FolgeTextBoxKrc)
        ' The first three patterns reject rows with MKUKATPA20 after the keyword, so those rows
        ' fall through to the later A20 patterns; the lookbehind keeps SYN OUT and SYN PULSE out
        ' of the plain OUT and PULSE patterns; the NAME/CHANGES pattern sits before the comment
        ' pattern, so a ";FOLD ;" stamp line is classified as a stamp.
        mMovRxStrings = New String() _
        {"PTP (?!.*MKUKATPA20)", "LIN (?!.*MKUKATPA20)", "CIRC (?!.*MKUKATPA20)", "SPLINE ", "SPL ", "SLIN ", "SCIRC ", _
         "PTP .*MKUKATPA20", "LIN .*MKUKATPA20", "CIRC .*MKUKATPA20", _
         "LIN .*MKUKATPA20", "CIRC .*MKUKATPA20", _
         "LIN .*MKUKATPA20", "CIRC .*MKUKATPA20", _
         "WAIT Time.*MKUKATPBASIS", "WAIT FOR .*MKUKATPBASIS", _
         "(?<!SYN )OUT \d+.*MKUKATPBASIS", "(?<!SYN )PULSE \d+.*MKUKATPBASIS", _
         "SYN OUT \d+.*MKUKATPBASIS", "SYN PULSE.*MKUKATPBASIS", _
         "IBUS .*MKUKATPBASIS", "ANOUT CHANNEL.*MKUKATPBASIS", _
         "ANOUT ON.*MKUKATPBASIS", "TORQMON.*MKUKATPBASIS", "NAME:.+CHANGES:", _
         "^;(?!(FOLD))|;FOLD\s*;"}
        ' Stored before the Nothing check, so the name lookups still have the text box when no
        ' source unit is given.
        mTextBox = aTextBox
        ' Without a source unit the object still serves the getDefault factories, which do not
        ' read instance state.
        If aSrcUnit Is Nothing Then
            Exit Sub
        End If
        mSrcUnit = aSrcUnit
        ' Classification happens only here; changing mSrcUnit.mStartLine later does not update
        ' mMovType.
        mMovType = getMovType(mSrcUnit.mStartLine)
    End Sub
    ''' <summary>
    ''' Tests each pattern in array order with unanchored, case-sensitive matching and returns the
    ''' first index that matches; the template from getDefaultCommentSrcUnit matches none of the
    ''' first 25 patterns and hits the last one through ";FOLD\s*;". A row that matches nothing,
    ''' including an empty string, yields movTypes.Noteditable.
    ''' </summary>
    Public Function getMovType(ByVal aRow As String) As movTypes
        For i As Integer = 0 To mMovRxStrings.Length - 1
            Dim mRx As New Regex(mMovRxStrings(i))
            If mRx.IsMatch(aRow) Then
                ' Returning the loop index ties array position to the movTypes value, so inserting
                ' or moving a pattern shifts every later type.
                Return i
            End If
        Next
        Return movTypes.Noteditable
    End Function
    ''' <summary>
    ''' Returns the readable fold header, which is the text after "FOLD" up to the first ";%",
    ''' trimmed. For the PTP template "FOLD" is at index 1, so the result is "PTP P1 CONT Vel=100 %
    ''' PDAT1 Tool[1]:Brenner_180_1 Base[0]".
    ''' </summary>
    Public Function getShortMovRow(Optional ByRef rowNum As Integer = -1) As String
        Dim mMovRow As String = ""
        Dim mFoldBegin As Integer = mSrcUnit.mStartLine.IndexOf("FOLD")
        Dim mFoldEnd As Integer = mSrcUnit.mStartLine.IndexOf(";%")
        If mFoldEnd > -1 Then
            mMovRow = (mSrcUnit.mStartLine.Substring(mFoldBegin + 4, mFoldEnd - mFoldBegin - 4)).Trim
        Else
            ' Without ";%" the remainder is taken untrimmed, so any leading space is kept.
            mMovRow = mSrcUnit.mStartLine.Substring(mFoldBegin + 4)
        End If
        ' rowNum is ByRef: any value other than -1 is stored as this unit's view row, and the
        ' caller always gets it back incremented by one.
        If rowNum <> -1 Then
            mSrcUnit.mViewRowNum = rowNum
        End If
        rowNum = rowNum + 1
        ' Child units of a spline that carry a %MKUKATP tag are appended on their own lines with
        ' the same counter, so handleNewMov's start value of 1 numbers the spline 1 and its tagged
        ' children 2, 3 and so on.
        If mMovType = movTypes.Spline Then
            For Each aSrcUnit As SrcUnitKrc In mSrcUnit.mSrcUnits
                Dim mrx As New Regex("%MKUKATP")
                If mrx.IsMatch(aSrcUnit.mStartLine) Then
                    ' Each child gets its own type from its constructor; a child that is itself a
                    ' Spline recurses in turn. The children have no text box, so they must not
                    ' call getToolName or getBaseName.
                    Dim mMovUnit As New MovUnitKrc(aSrcUnit, Nothing)
                    mMovRow = mMovRow & vbCrLf & mMovUnit.getShortMovRow(rowNum)
                End If
            Next
        End If
        Return mMovRow
    End Function
    ''' <summary>
    ''' Prepares a freshly inserted move. It parses the current header into mMovValues, replaces
    ''' points, velocity, motion data and, for the A20 types, program, weld set and comment with the
    ''' suggested last values, and then regenerates the start line.
    ''' </summary>
    Public Sub handleNewMov(ByVal suggLastValues As DatFileKrc.tSuggLast)
        ' Starting at 1 makes this unit view row 1 and numbers any spline children after it.
        Dim mRowNum As Integer = 1
        Dim mMovRow As String
        mMovRow = getShortMovRow(mRowNum)
        parse(mMovRow)
        ' Only the circular types copy point2. The Sw and Off variants copy no velocity, Spline
        ' takes the spline name as coord1, and Spl, Slin and Scirc take points only.
        Select Case mMovType
            Case movTypes.Ptp
                mMovValues.coord1 = suggLastValues.point1
                mMovValues.vel = suggLastValues.ptpVel
                mMovValues.pdat = suggLastValues.ptpPara
            Case movTypes.Lin
                mMovValues.coord1 = suggLastValues.point1
                mMovValues.vel = suggLastValues.cpVel
                mMovValues.pdat = suggLastValues.cpPara
            Case movTypes.Circ
                mMovValues.coord1 = suggLastValues.point1
                mMovValues.coord2 = suggLastValues.point2
                mMovValues.vel = suggLastValues.cpVel
                mMovValues.pdat = suggLastValues.cpPara
            Case movTypes.PtpA20
                mMovValues.coord1 = suggLastValues.point1
                mMovValues.vel = suggLastValues.ptpVel
                mMovValues.pdat = suggLastValues.ptpPara
                mMovValues.prog = suggLastValues.prog
                mMovValues.weldset = suggLastValues.startSet
                mMovValues.comment = suggLastValues.comment
            Case movTypes.LinA20
                mMovValues.coord1 = suggLastValues.point1
                mMovValues.vel = suggLastValues.cpVel
                mMovValues.pdat = suggLastValues.cpPara
                mMovValues.prog = suggLastValues.prog
                mMovValues.weldset = suggLastValues.startSet
                mMovValues.comment = suggLastValues.comment
            Case movTypes.LinA20Sw
                mMovValues.coord1 = suggLastValues.point1
                mMovValues.pdat = suggLastValues.cpPara
                mMovValues.prog = suggLastValues.prog
                mMovValues.weldset = suggLastValues.startSet
                mMovValues.comment = suggLastValues.comment
            Case movTypes.LinA20Off
                mMovValues.coord1 = suggLastValues.point1
                mMovValues.pdat = suggLastValues.cpPara
                mMovValues.prog = suggLastValues.prog
                mMovValues.weldset = suggLastValues.startSet
                mMovValues.comment = suggLastValues.comment
            Case movTypes.CircA20
                mMovValues.coord1 = suggLastValues.point1
                mMovValues.coord2 = suggLastValues.point2
                mMovValues.vel = suggLastValues.cpVel
                mMovValues.pdat = suggLastValues.cpPara
                mMovValues.prog = suggLastValues.prog
                mMovValues.weldset = suggLastValues.startSet
                mMovValues.comment = suggLastValues.comment
            Case movTypes.CircA20Sw
                mMovValues.coord1 = suggLastValues.point1
                mMovValues.coord2 = suggLastValues.point2
                mMovValues.pdat = suggLastValues.cpPara
                mMovValues.prog = suggLastValues.prog
                mMovValues.weldset = suggLastValues.startSet
                mMovValues.comment = suggLastValues.comment
            Case movTypes.CircA20Off
                mMovValues.coord1 = suggLastValues.point1
                mMovValues.coord2 = suggLastValues.point2
                mMovValues.pdat = suggLastValues.cpPara
                mMovValues.prog = suggLastValues.prog
                mMovValues.weldset = suggLastValues.startSet
                mMovValues.comment = suggLastValues.comment
            Case movTypes.Spline
                mMovValues.coord1 = suggLastValues.splName
                mMovValues.vel = suggLastValues.cpVel
                mMovValues.pdat = suggLastValues.cpPara
            Case movTypes.Spl
                mMovValues.coord1 = suggLastValues.point1
            Case movTypes.Slin
                mMovValues.coord1 = suggLastValues.point1
            Case movTypes.Scirc
                mMovValues.coord1 = suggLastValues.point1
                mMovValues.coord2 = suggLastValues.point2
        End Select
        createStartLine()
    End Sub
    ''' <summary>
    ''' Dispatches to the builder for each type; types without a case here, including the A20 Sw and
    ''' Off variants and every non-motion type, fall through with no action.
    ''' </summary>
    Private Sub createStartLine()
        Select Case mMovType
            Case movTypes.Ptp
                createPtpStartLine()
            Case movTypes.Lin
                createLinStartLine()
            Case movTypes.Circ
                createCircStartLine()
            Case movTypes.PtpA20
                createPtpA20StartLine()
            Case movTypes.LinA20
                createLinA20StartLine()
            Case movTypes.CircA20
                createCircA20StartLine()
            Case movTypes.Spline
                createSplineStartLine()
            Case movTypes.Spl
                createSplStartLine()
            Case movTypes.Slin
                createSlinStartLine()
            Case movTypes.Scirc
                createScircStartLine()
        End Select
    End Sub
    ''' <summary>
    ''' Dispatches to the per-type parsers that fill mMovValues from a header such as getShortMovRow
    ''' returns; Spl, Slin and Scirc have empty cases and, like unlisted types, leave mMovValues as
    ''' it was.
    ''' </summary>
    Public Sub parse(ByVal aRow As String)
        Select Case mMovType
            Case movTypes.Ptp
                parsePtpValues(aRow)
            Case movTypes.Lin
                parseLinValues(aRow)
            Case movTypes.Circ
                parseCircValues(aRow)
            Case movTypes.PtpA20
                parsePtpA20Values(aRow)
            Case movTypes.LinA20
                parseLinA20Values(aRow)
            Case movTypes.CircA20
                parseCircA20Values(aRow)
            Case movTypes.Spline
                parseSplineRow(aRow)
            Case movTypes.Spl
            Case movTypes.Slin
            Case movTypes.Scirc
        End Select
    End Sub
    ''' <summary>
    ''' True for the three circular types, whose headers carry a second point name; getPoints reads
    ''' that extra token only when this holds.
    ''' </summary>
    Private Function isZweiPtMov() As Boolean
        If mMovType = movTypes.Circ Then
            Return True
        ElseIf mMovType = movTypes.CircA20 Then
            Return True
        ElseIf mMovType = movTypes.Scirc Then
            Return True
        Else : Return False
        End If
    End Function
    ''' <summary>
    ''' Skips spaces from i, then collects characters up to and including the first "=", leaving i
    ''' on that "=" so the caller must step past it. From i=0 in "  Vel=100" it returns "Vel=" with
    ''' i=5; without "=" it returns the rest and leaves i at the row length.
    ''' </summary>
    Private Function getNextLabel(ByRef i As Integer, ByVal aRow As String) As String
        Dim mKeyWord As String = ""
        ' These For loops reuse the ByRef i as their counter: Exit For leaves it on the stopping
        ' character, a loop that finishes leaves it at aRow.Length, and a start past the end
        ' leaves it unchanged.
        For i = i To aRow.Length - 1
            If aRow(i) <> " " Then
                Exit For
            End If
        Next
        For i = i To aRow.Length - 1
            If aRow(i) = "=" Then
                mKeyWord = mKeyWord & "="
                Exit For
            End If
            mKeyWord = mKeyWord & aRow(i)
        Next
        Return mKeyWord
    End Function
    ''' <summary>
    ''' Skips spaces, then returns the token up to the next space, leaving i on that space or at the
    ''' row length; from 0 in "Vel=100 % PDAT1" it gives "Vel=100" and i=7.
    ''' </summary>
    Private Function getNextPara(ByRef i As Integer, ByVal aRow As String) As String
        Dim mKeyWord As String = ""
        For i = i To aRow.Length - 1
            If aRow(i) <> " " Then
                Exit For
            End If
        Next
        For i = i To aRow.Length - 1
            If aRow(i) = " " Then
                Exit For
            End If
            mKeyWord = mKeyWord & aRow(i)
        Next
        Return mKeyWord
    End Function
    ''' <summary>
    ''' Skips spaces, then takes the run of digits, "." and "-" characters; from 0 in " 1.6 m/s" it
    ''' returns "1.6" with i=4 on the following space. The number format is not checked, and a
    ''' non-numeric first character gives an empty string.
    ''' </summary>
    Private Function getNumPara(ByRef i As Integer, ByVal aRow As String) As String
        Dim allowedChars As String = ".-0123456789"
        Dim mKeyWord As String = ""
        For i = i To aRow.Length - 1
            If aRow(i) <> " " Then
                Exit For
            End If
        Next
        For i = i To aRow.Length - 1
            If Not allowedChars.Contains(aRow(i)) Then
                Exit For
            End If
            mKeyWord = mKeyWord & aRow(i)
        Next
        Return mKeyWord
    End Function
    ''' <summary>
    ''' Reads point names from the raw start line, beginning where FolgeUnitKrc.mrxBewegung matches.
    ''' It skips the token at the match position, skips spaces and takes the next token. If the
    ''' match begins at "CIRC" in ";FOLD CIRC P1 P2 Vel=1 ...", the result is "P1" and p2 becomes
    ''' "P2"; non-circular types leave p2 empty, and no match returns an empty string.
    ''' </summary>
    Public Overridable Function getPoints(Optional ByRef p2 As String = "") As String
        Dim mMovName As String = ""
        ' p2 is cleared first, so a caller never sees a value left over from an earlier call.
        p2 = ""
        Dim i As Integer = 0
        Dim mMatch As Match = FolgeUnitKrc.mrxBewegung.Match(mSrcUnit.mStartLine)
        If mMatch.Success Then
            i = mMatch.Index
            For i = i To mSrcUnit.mStartLine.Length - 1
                If mSrcUnit.mStartLine(i) = " " Then
                    Exit For
                End If
            Next
            For i = i To mSrcUnit.mStartLine.Length - 1
                If mSrcUnit.mStartLine(i) <> " " Then
                    Exit For
                End If
            Next
            For i = i To mSrcUnit.mStartLine.Length - 1
                If mSrcUnit.mStartLine(i) = " " Then
                    Exit For
                End If
                mMovName = mMovName & mSrcUnit.mStartLine(i)
            Next
            If isZweiPtMov() Then
                For i = i To mSrcUnit.mStartLine.Length - 1
                    If mSrcUnit.mStartLine(i) <> " " Then
                        Exit For
                    End If
                Next
                For i = i To mSrcUnit.mStartLine.Length - 1
                    If mSrcUnit.mStartLine(i) = " " Then
                        Exit For
                    End If
                    p2 = p2 & mSrcUnit.mStartLine(i)
                Next
            End If
        End If
        Return mMovName
    End Function
    ''' <summary>
    ''' Maps a 1-based tool number to mMainForm.mToolNames(i - 1). The upper check is i &lt; Count -
    ''' 1, so with five names, i from 1 to 3 returns entries 0 to 2 and 4 or more returns " ".
    ''' mTextBox must be set; i is ByRef but is not changed.
    ''' </summary>
    Public Function getToolName(ByRef i As Integer) As String
        'returns the name of the requested tool if i is in valid range
        'returns " " on error
        Dim toolName As String = " "
        If i < 1 Then
            Return toolName
        End If
        If i < mTextBox.mMainForm.mToolNames.Count - 1 Then
            toolName = mTextBox.mMainForm.mToolNames(i - 1).ToString
        End If
        Return (toolName)
    End Function
    ''' <summary>
    ''' Uses the same 1-based lookup into mBaseNames, but the upper bound is taken from
    ''' mToolNames.Count, so the accepted range follows the size of the tool list.
    ''' </summary>
    Public Function getBaseName(ByVal i As Integer) As String
        'returns the name of the requested base if i is in valid range
        'returns " " on error
        Dim baseName As String = " "
        If i < 1 Then
            Return baseName
        End If
        If i < mTextBox.mMainForm.mToolNames.Count - 1 Then
            baseName = mTextBox.mMainForm.mBaseNames(i - 1).ToString
        End If
        Return (baseName)
    End Function
    ''' <summary>
    ''' Each factory builds a new template unit from a fixed fold header and an end line. The local
    ''' mSrcUnit shadows the field, so the instance's own unit is untouched. The text before ";%" is
    ''' what getShortMovRow shows, and the %M tag after it is what getMovType's patterns test.
    ''' </summary>
    Public Function getDefaultPtpSrcUnit() As SrcUnitKrc
        Dim mSrcUnit As New SrcUnitKrc(";FOLD PTP P1 CONT Vel=100 % PDAT1 " & _
            "Tool[1]:Brenner_180_1 Base[0];%{PE}%R 5.5.32,%MKUKATPBASIS,%CMOVE,%VPTP,%P 1:PTP, " & _
                            "2:P1, 3:C_PTP, 5:100, 7:PDAT1")
        mSrcUnit.mEndLine = ";ENDFOLD"
        Return mSrcUnit
    End Function
    Public Function getDefaultLinSrcUnit() As SrcUnitKrc
        Dim mSrcUnit As New SrcUnitKrc(";FOLD LIN P1 Vel=2 m/s CPDAT1 Tool[1]:Brenner Base[0];%{PE}%R 5.5.29,%MKUKATPBASIS,%CMOVE,%VLIN,%P 1:LIN, 2:P1, 3:, 5:2, 7:CPDAT1")
        mSrcUnit.mEndLine = ";ENDFOLD"
        Return mSrcUnit
    End Function
    Public Function getDefaultCirSrcUnit() As SrcUnitKrc
        Dim mSrcUnit As New SrcUnitKrc(";FOLD CIRC P1 P2 Vel=1 m/s CPDAT1 Tool[2] Base[1]:UG10;%{PE}%R 5.5.29,%MKUKATPBASIS,%CMOVE,%VCIRC,%P 1:CIRC, 2:P1, 3:P2, 4:, 6:1, 8:CPDAT1")
        mSrcUnit.mEndLine = ";ENDFOLD"
        Return mSrcUnit
    End Function
    Public Function getDefaultPtpA20SrcUnit() As SrcUnitKrc
        Dim mSrcUnit As New SrcUnitKrc(";FOLD PTP P13 Vel= 100 % PDAT3 ARC_ON  Pgno= 3 S5 Sasdf6 Tool[1]:Brenner Base[0];%{PE}%R 5.5.0,%MKUKATPA20,%CARC_ON,%VPTP,%P 1:PTP, 2:P13, 3:, 5:100, 7:PDAT3, 10:3, 11:S5, 12:Sasdf6")
        mSrcUnit.mEndLine = ";ENDFOLD"
        Return mSrcUnit
    End Function
    Public Function getDefaultLinA20SrcUnit() As SrcUnitKrc
        Dim mSrcUnit As New SrcUnitKrc(";FOLD LIN P14 Vel= 1.6 m/s CPDAT6 ARC_ON  Pgno= 2 S7 Seam7 Tool[1]:Brenner Base[0];%{PE}%R 5.5.0,%MKUKATPA20,%CARC_ON,%VLIN,%P 1:LIN, 2:P14, 3:, 5:1.6, 7:CPDAT6, 10:2, 11:S7, 12:Seam7")
        mSrcUnit.mEndLine = ";ENDFOLD"
        Return mSrcUnit
    End Function
    Public Function getDefaultCircA20SrcUnit() As SrcUnitKrc
        Dim mSrcUnit As New SrcUnitKrc(";FOLD CIRC P32 P33 Vel= 1.5 m/s CPDAT20 ARC_ON  Pgno= 1 S10 MyasdSeam10 Tool[1]:Brenner Base[0];%{PE}%R 5.5.0,%MKUKATPA20,%CARC_ON,%VCIRC,%P 1:CIRC, 2:P32, 3:P33, 4:C_DIS, 6:1.5, 8:CPDAT20, 11:1, 12:S10, 13:MyasdSeam10")
        mSrcUnit.mEndLine = ";ENDFOLD"
        Return mSrcUnit
    End Function
    Public Function getDefaultLinA20SwSrcUnit() As SrcUnitKrc
        Dim mSrcUnit As New SrcUnitKrc(";FOLD LIN P24 CONT CPDAT14 ARC  Pgno= 2 W8_49 Tool[1]:Brenner Base[0];%{PE}%R 5.5.0,%MKUKATPA20,%CARC_SWI,%VLIN,%P 1:LIN, 2:P24, 3:C_DIS, 5:2, 7:CPDAT14, 10:2, 11:W8_49")
        mSrcUnit.mEndLine = ";ENDFOLD"
        Return mSrcUnit
    End Function
    Public Function getDefaultCircA20SwSrcUnit() As SrcUnitKrc
        Dim mSrcUnit As New SrcUnitKrc(";FOLD CIRC P34 P35 CPDAT21 ARC  Pgno= 1 W8_53 Tool[1]:Brenner Base[0];%{PE}%R 5.5.0,%MKUKATPA20,%CARC_SWI,%VCIRC,%P 1:CIRC, 2:P34, 3:P35, 4:C_DIS, 6:1.5, 8:CPDAT21, 11:1, 12:W8_53")
        mSrcUnit.mEndLine = ";ENDFOLD"
        Return mSrcUnit
    End Function
    Public Function getDefaultLinA20OffSrcUnit() As SrcUnitKrc
        Dim mSrcUnit As New SrcUnitKrc(";FOLD LIN P28 CPDAT17 ARC_OFF  Pgno= 1 E24 Seam8 Tool[1]:Brenner Base[0];%{PE}%R 5.5.0,%MKUKATPA20,%CARC_OFF,%VLIN,%P 1:LIN, 2:P28, 3:C_DIS, 5:2, 7:CPDAT17, 10:1, 11:E24, 12:Seam8")
        mSrcUnit.mEndLine = ";ENDFOLD"
        Return mSrcUnit
    End Function
    Public Function getDefaultCircA20OffSrcUnit() As SrcUnitKrc
        Dim mSrcUnit As New SrcUnitKrc(";FOLD CIRC P36 P37 CPDAT22 ARC_OFF  Pgno= 1 E25 MyasdSeam10 Tool[1]:Brenner Base[0];%{PE}%R 5.5.0,%MKUKATPA20,%CARC_OFF,%VCIRC,%P 1:CIRC, 2:P36, 3:P37, 4:C_DIS, 6:1.5, 8:CPDAT22, 11:1, 12:E25, 13:MyasdSeam10")
        mSrcUnit.mEndLine = ";ENDFOLD"
        Return mSrcUnit
    End Function
    Public Function getDefaultSplineSrcUnit() As SrcUnitKrc
        Dim mSrcUnit As New SrcUnitKrc(";FOLD SPLINE S1 Vel=1 m/s CPDAT4 Tool[1]:Brenner Base[1]:UG10 extTCP;%{P}%R 5.5.29,%MKUKATPBASIS,%CSPL_PARENT,%VSPL_CP,%P 2:S1, 3:, 5:1, 7:CPDAT4")
        mSrcUnit.mEndLine = ";ENDFOLD"
        Return mSrcUnit
    End Function
    Public Function getDefaultSplSrcUnit() As SrcUnitKrc
        Dim mSrcUnit As New SrcUnitKrc(";FOLD SPL P6 CD;%{E}%R 5.5.29,%MKUKATPBASIS,%CSPLINE,%VSPL,%P 1:SPL, 2:P6")
        mSrcUnit.mEndLine = ";ENDFOLD"
        Return mSrcUnit
    End Function
    Public Function getDefaultSlinSrcUnit() As SrcUnitKrc
        Dim mSrcUnit As New SrcUnitKrc(";FOLD SLIN P7;%{E}%R 5.5.29,%MKUKATPBASIS,%CSPLINE,%VSLIN,%P 1:SLIN, 2:P7")
        mSrcUnit.mEndLine = ";ENDFOLD"
        Return mSrcUnit
    End Function
    Public Function getDefaultScircSrcUnit() As SrcUnitKrc
        Dim mSrcUnit As New SrcUnitKrc(";FOLD SCIRC P8 P9 CD;%{E}%R 5.5.29,%MKUKATPBASIS,%CSPLINE,%VSCIRC,%P 1:SCIRC, 2:P8, 3:P9")
        mSrcUnit.mEndLine = ";ENDFOLD"
        Return mSrcUnit
    End Function
    Public Function getDefaultWaitSrcUnit() As SrcUnitKrc
        Dim mSrcUnit As New SrcUnitKrc(";FOLD WAIT Time=1 sec;%{PE}%R 5.5.29,%MKUKATPBASIS,%CWAIT,%VWAIT,%P 2:1")
        mSrcUnit.mEndLine = ";ENDFOLD"
        Return mSrcUnit
    End Function
    Public Function getDefaultWaitForSrcUnit() As SrcUnitKrc
        Dim mSrcUnit As New SrcUnitKrc(";FOLD WAIT FOR ( IN 33 'Einfahrfreigabe 1 (Schw. UG10)' ) CONT;%{PE}%R 5.5.31,%MKUKATPBASIS,%CEXT_WAIT_FOR,%VEXT_WAIT_FOR,%P 2:, 4:, 5:$IN, 6:33, 7:Einfahrfreigabe 1 (Schw. OP20), 9:CONTINUE")
        mSrcUnit.mEndLine = ";ENDFOLD"
        Return mSrcUnit
    End Function
    Public Function getDefaultOutSrcUnit() As SrcUnitKrc
        Dim mSrcUnit As New SrcUnitKrc(";FOLD OUT 65 'Anfrage Vorrichtung/Greifer schliessen 1' State=FALSE ;%{PE}%R 5.5.31,%MKUKATPBASIS,%COUT,%VOUTX,%P 2:65, 3:Anfrage Vorrichtung/Greifer schliessen 1, 5:FALSE, 6:")
        mSrcUnit.mEndLine = ";ENDFOLD"
        Return mSrcUnit
    End Function
    Public Function getDefaultPulseSrcUnit() As SrcUnitKrc
        Dim mSrcUnit As New SrcUnitKrc(";FOLD PULSE 2 'Rueckmeldung Jobnr Bit 2' State=TRUE CONT Time=3 sec;%{PE}%R 5.5.29,%MKUKATPBASIS,%COUT,%VPULSE,%P 2:2, 3:Rueckmeldung Jobnr Bit 2, 5:TRUE, 6:CONTINUE, 8:3")
        ' The pulse template's end line is indented, unlike the others.
        mSrcUnit.mEndLine = "   ;ENDFOLD"
        Return mSrcUnit
    End Function
    Public Function getDefaultSynoutSrcUnit() As SrcUnitKrc
        Dim mSrcUnit As New SrcUnitKrc(";FOLD SYN OUT 5 'Rueckmeldung Jobnr Bit 5' State=TRUE at END Delay=-1000 ms;%{PE}%R 5.5.29,%MKUKATPBASIS,%COUT,%VSYNOUT,%P 2:5, 3:Rueckmeldung Jobnr Bit 5, 5:TRUE, 7:1, 9:-2000, 12:-1000")
        mSrcUnit.mEndLine = ";ENDFOLD"
        Return mSrcUnit
    End Function
    Public Function getDefaultSynpulseSrcUnit() As SrcUnitKrc
        Dim mSrcUnit As New SrcUnitKrc(";FOLD SYN PULSE 2 'Rueckmeldung Jobnr Bit 2' State=FALSE Time=3 sec at END Delay=-1000 ms;%{PE}%R 5.5.29,%MKUKATPBASIS,%COUT,%VSYNPULSE,%P 2:2, 3:Rueckmeldung Jobnr Bit 2, 5:FALSE, 7:3, 10:1, 12:0, 15:-1000")
        mSrcUnit.mEndLine = ";ENDFOLD"
        Return mSrcUnit
    End Function
    Public Function getDefaultIbusSrcUnit() As SrcUnitKrc
        Dim mSrcUnit As New SrcUnitKrc(";FOLD IBUS OFF;%{PE}%R 5.5.29,%MKUKATPBASIS,%CIBUS,%VMAP,%P 2:#OFF, 3:1")
        mSrcUnit.mEndLine = ";ENDFOLD"
        Return mSrcUnit
    End Function
    Public Function getDefaultAoutSrcUnit() As SrcUnitKrc
        Dim mSrcUnit As New SrcUnitKrc(";FOLD ANOUT CHANNEL_7=1 ;%{PE}%R 5.5.29,%MKUKATPBASIS,%CANA,%VANOUT_STAT,%P 2:CHANNEL_7, 4:1")
        mSrcUnit.mEndLine = ";ENDFOLD"
        Return mSrcUnit
    End Function
    Public Function getDefaultAnoutonSrcUnit() As SrcUnitKrc
        Dim mSrcUnit As New SrcUnitKrc(";FOLD ANOUT ON CHANNEL_2=10 * VEL_ACT  Offset=0.7  Delay=0.5 [sec];%{PE}%R 5.5.29,%MKUKATPBASIS,%CANA,%VANOUT_DYN,%P 2:ON, 3:CHANNEL_2, 5:10, 7:$VEL_ACT, 9:0.7, 12:0.5")
        mSrcUnit.mEndLine = ";ENDFOLD"
        Return mSrcUnit
    End Function
    Public Function getDefaultTorqmonSrcUnit() As SrcUnitKrc
        Dim mSrcUnit As New SrcUnitKrc(";FOLD TORQMON SetLimits Axis 1: 50 % Axis 2: 200 % Axis 3: 50 % Axis 4: 50 % Axis 5: 50 % Axis 6: 50 %;%{PE}%R 5.5.29,%MKUKATPBASIS,%CTQ_MON,%VTQ_LIMITS,%P 2:TQ_LIMITS, 4:50, 7:200, 10:50, 13:50, 16:50, 19:50")
        mSrcUnit.mEndLine = ";ENDFOLD"
        Return mSrcUnit
    End Function
    Public Function getDefaultStampSrcUnit() As SrcUnitKrc
        ' Because the header holds "NAME:" followed later by "CHANGES:", getMovType classifies
        ' this template with the stamp pattern before it reaches the comment pattern.
        Dim mSrcUnit As New SrcUnitKrc(";FOLD ; 3.7.12 13:06  NAME: jdoe CHANGES: machs kapuuutt;%{PE}%R 5.5.29,%MKUKATPBASIS,%CCOMMENT,%VSTAMP,%P 1:;, 2:3.7.12 13:06, 3: NAME:, 4:jdoe, 5:CHANGES:, 6:machs kapuuutt")
        mSrcUnit.mEndLine = ";ENDFOLD"
        Return mSrcUnit
    End Function
    Public Function getDefaultCommentSrcUnit() As SrcUnitKrc
        Dim mSrcUnit As New SrcUnitKrc(";FOLD ; da is mein Kommentar;%{PE}%R 5.5.29,%MKUKATPBASIS,%CCOMMENT,%VNORMAL,%P 2:da is mein Kommentar")
        mSrcUnit.mEndLine = ";ENDFOLD"
        Return mSrcUnit
    End Function
    ''' <summary>
    ''' Maps a movTypes value to its template factory; Noteditable and any other unlisted value
    ''' return Nothing, so callers must check the result.
    ''' </summary>
    Public Function getDefaultMovSrcUnit(ByVal aMovType As MovUnitKrc.movTypes) As SrcUnitKrc
        Select Case aMovType
            Case movTypes.Ptp
                Return getDefaultPtpSrcUnit()
            Case movTypes.Lin
                Return getDefaultLinSrcUnit()
            Case movTypes.Circ
                Return getDefaultCirSrcUnit()
            Case movTypes.PtpA20
                Return getDefaultPtpA20SrcUnit()
            Case movTypes.LinA20
                Return getDefaultLinA20SrcUnit()
            Case movTypes.CircA20
                Return getDefaultCircA20SrcUnit()
            Case movTypes.LinA20Sw
                Return getDefaultLinA20SwSrcUnit()
            Case movTypes.CircA20Sw
                Return getDefaultCircA20SwSrcUnit()
            Case movTypes.LinA20Off
                Return getDefaultLinA20OffSrcUnit()
            Case movTypes.CircA20Off
                Return getDefaultCircA20OffSrcUnit()
            Case movTypes.Spline
                Return getDefaultSplineSrcUnit()
            Case movTypes.Spl
                Return getDefaultSplSrcUnit()
            Case movTypes.Slin
                Return getDefaultSlinSrcUnit()
            Case movTypes.Scirc
                Return getDefaultScircSrcUnit()
            Case movTypes.Wait
                Return getDefaultWaitSrcUnit()
            Case movTypes.Waitfor
                Return getDefaultWaitForSrcUnit()
            Case movTypes.Out
                Return getDefaultOutSrcUnit()
            Case movTypes.Pulse
                Return getDefaultPulseSrcUnit()
            Case movTypes.Synout
                Return getDefaultSynoutSrcUnit()
            Case movTypes.Synpulse
                Return getDefaultSynpulseSrcUnit()
            Case movTypes.Ibus
                Return getDefaultIbusSrcUnit()
            Case movTypes.Anout
                Return getDefaultAoutSrcUnit()
            Case movTypes.Anouton
                Return getDefaultAnoutonSrcUnit()
            Case movTypes.Torqmon
                Return getDefaultTorqmonSrcUnit()
            Case movTypes.Stamp
                Return getDefaultStampSrcUnit()
            Case movTypes.Comment
                Return getDefaultCommentSrcUnit()
            Case Else
                Return Nothing
        End Select
    End Function
    ''' <summary>
    ''' LogicTypes, LogicVariable and LogicLimits are parallel five-entry arrays with the same index
    ''' order.
    ''' </summary>
    Private LogicTypes() As String = {"IN", "OUT", "CYCFLAG", "FLAG", _
        "TIMER_FLAG"}
    ''' <summary>
    ''' Each entry is a String.Format pattern, so String.Format(LogicVariable(0), 12) gives "
    ''' $IN[12] " with its surrounding spaces.
    ''' </summary>
    Public LogicVariable() As String = {" $IN[{0}] ", " $OUT[{0}] ", _
        " $CYCFLAG[{0}] ", " $FLAG[{0}] ", " $TIMER_FLAG[{0}] "}
    ''' <summary>
    ''' LogicLimits(k) is paired with LogicTypes(k); for example, 200 goes with CYCFLAG.
    ''' </summary>
    Public LogicLimits() As Integer = {2048, 2048, 200, 999, 30}
    ''' <summary>
    ''' Holds "=" followed by the 26 lower-case and then the 26 upper-case ASCII letters.
    ''' </summary>
    Public gZeichen As String = "=abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ"
End Class
