' Keeps one program block (a PTP, LIN, CIR, KLIN, KCIR or LIN SUCHEN motion, a jump, a label, a
' comment, a "Warte auf Folgenstart" row or an expert FOLD) consistent in three forms: the FOLD
' start line with its view text and its "%P n:value" list, the mParas list, and the generated code
' in the child marked "{H}". parseMovValues checks an edited view row, merges it into mParas and
' writes the "%P" list back. updateFooter then rebuilds the footer from mParas, the SPS child rows
' and mSpsFlags, numbering points and trigger calls through ByRef counters carried from move to
' move, and refreshes the view text. The mSpsUnit helper classifies child rows and checks
' integers.
Option Strict Off
Imports System.Text.RegularExpressions

''' <summary>
''' Across the class, mParas(i) holds the value written after "i+1:" in the "%P" list. So mParas(5)
''' is the value of parameter 6, which is the VE value for PTP, LIN and CIR rows and the Genau value
''' for KLIN and KCIR rows.
''' </summary>
Public Class MovUnit
    ''' <summary>
    ''' The block being edited. Its mStartLine, mParas, mSrcUnits and mSpsFlags are read and
    ''' rewritten in place, and its children hold the SPS rows and the footer block.
    ''' </summary>
    Public mSrcUnit As SrcUnit
    ''' <summary>
    ''' Helper built over the same source unit. It classifies child rows with getSpsType, looks up
    ''' insert orders and default SPS units, and checks integers. getSpsTrigRows points its mSrcUnit
    ''' at each child in turn, so afterwards it refers to the last child, not to the move.
    ''' </summary>
    Public mSpsUnit As SpsUnit
    ''' <summary>
    ''' The movTypes flag of this block. The constructor reads it from the start line; it stays 0
    ''' when no source unit is given.
    ''' </summary>
    Public mMovType As Integer = 0
    ''' <summary>
    ''' Bit mask used as "mMovType And mBewegungen". 249983 is the sum of the enum values 1 through
    ''' 64 (Ptp to LinSuchen) and 4096, 16384, 32768, 65536 and 131072. The test is therefore
    ''' non-zero for those kinds and zero for Label, Sprung, Comment, Folgenstart, Expert and
    ''' SPLINE.
    ''' </summary>
    Public mBewegungen As Integer
    ''' <summary>
    ''' Block that receives the generated code. getFooter picks the first child whose start line
    ''' contains "{H}" and otherwise returns mSrcUnit itself, in which case generated lines are
    ''' appended to the move's own children. The comment branches of updateFooter can set it to
    ''' Nothing.
    ''' </summary>
    Public mFooter As SrcUnit = Nothing
    Private nummerierungsZeichen As String = " :0123456789"
    ''' <summary>
    ''' Supplies mIoSettings.mIoLimit as the upper bound for E numbers, the user ini files, and
    ''' mUserParas for the user SPS default.
    ''' </summary>
    Public mMainForm As MainFormExt
    ''' <summary>
    ''' Compared with the thresholds 32, 65, 128 and 256 and with named members to choose parameter
    ''' positions and generated text. It keeps its default value when the constructor gets no source
    ''' unit.
    ''' </summary>
    Public mArchivType As Globals.ArchivTypes

    ''' <summary>
    ''' Each member is a distinct power of two, so a kind can be tested against a mask with And, as
    ''' done with mBewegungen.
    ''' </summary>
    Enum movTypes
        Ptp = 1
        Lin = 2
        Circ = 4
        Kptp = 8
        Klin = 16
        Kcirc = 32
        LinSuchen = 64
        Label = 128
        Sprung = 256
        Comment = 512
        Folgenstart = 1024
        Expert = 2048
        SPTP = 4096
        SPLINE = 8192
        SPL = 16384
        SLIN = 32768
        SCIR = 65536
        ENDSPL = 131072
    End Enum

    ''' <summary>
    ''' The SpsUnit helper is built even when aSrcUnit is Nothing; in that case mSrcUnit, mMovType,
    ''' mFooter and mArchivType keep their defaults. With a source unit, the kind is read from its
    ''' start line, so a start line that getMovType does not recognise makes the constructor throw.
    ''' </summary>
    Public Sub New(ByVal aSrcUnit As SrcUnit, ByVal aMainForm As MainFormExt, ByVal aArchivType As Globals.ArchivTypes)
        mMainForm = aMainForm
        mSpsUnit = New SpsUnit(aSrcUnit, aMainForm, aArchivType)
        mBewegungen = 249983
        If Not aSrcUnit Is Nothing Then
            mSrcUnit = aSrcUnit
            mMovType = getMovType(mSrcUnit.mStartLine)
            ' getFooter walks mSrcUnit.mSrcUnits, so it has to run after mSrcUnit is assigned.
            mFooter = getFooter()
            mArchivType = aArchivType
        End If
    End Sub

    ''' <summary>
    ''' Classifies either a full ";FOLD ..." start line or a bare view row, since each pattern
    ''' allows leading spaces, an optional ";FOLD" prefix and digits before the keyword. The row is
    ''' upper-cased first, so "Label", "goto" or "Warte auf Folgenstart" match in any case. Branches
    ''' are tried in order and the first match wins. Kptp and the S* kinds have no branch here, and
    ''' a row matching nothing throws.
    ''' </summary>
    Public Overridable Function getMovType(ByVal aRow As String) As MovUnit.movTypes
        Dim gotoRegex As New Regex("^\s*(;\s*FOLD)*\s*GOT")
        Dim labelRegex As New Regex("^\s*(;\s*FOLD)*\s*LAB")
        Dim commentRegex As New Regex("^\s*(;\s*FOLD)*\s*--")
        Dim ptpRegex As New Regex("^\s*(;\s*FOLD)*\d*\s*PTP")
        ' Tested before linRegex below, because linRegex also matches a row starting with "LIN
        ' SUCHEN" and would classify it as plain LIN.
        Dim linSuchenRegex As New Regex("^\s*(;\s*FOLD)*\d*\s*LIN SUCHEN")
        Dim linRegex As New Regex("^\s*(;\s*FOLD)*\d*\s*LIN")
        Dim circRegex As New Regex("^\s*(;\s*FOLD)*\d*\s*CIR")
        Dim klinRegex As New Regex("^\s*(;\s*FOLD)*\d*\s*KLIN")
        Dim kcircRegex As New Regex("^\s*(;\s*FOLD)*\d*\s*KCIR")
        Dim folgenstartRegex As New Regex("^\s*(;\s*FOLD)*\s*WARTE AUF FOLGENSTART")
        ' Unanchored and tested last. VEXPERT may stand anywhere in the row, but a row that
        ' matches any earlier pattern keeps that kind even if it also contains VEXPERT.
        Dim vexpertRegex As New Regex("VEXPERT")
        Dim returnType As movTypes

        aRow = aRow.ToUpper


        If ptpRegex.IsMatch(aRow) Then
            returnType = movTypes.Ptp
        ElseIf circRegex.IsMatch(aRow) Then
            returnType = movTypes.Circ
        ElseIf klinRegex.IsMatch(aRow) Then
            returnType = movTypes.Klin
        ElseIf kcircRegex.IsMatch(aRow) Then
            returnType = movTypes.Kcirc
        ElseIf linSuchenRegex.IsMatch(aRow) Then
            returnType = movTypes.LinSuchen
        ElseIf linRegex.IsMatch(aRow) Then
            returnType = movTypes.Lin
        ElseIf gotoRegex.IsMatch(aRow) Then
            returnType = movTypes.Sprung
        ElseIf labelRegex.IsMatch(aRow) Then
            returnType = movTypes.Label
        ElseIf commentRegex.IsMatch(aRow) Then
            returnType = movTypes.Comment
        ElseIf folgenstartRegex.IsMatch(aRow) Then
            returnType = movTypes.Folgenstart
        ElseIf vexpertRegex.IsMatch(aRow) Then
            returnType = movTypes.Expert
        Else
            ' The constructor calls this method, so this exception also ends construction of a
            ' MovUnit.
            Throw New Exception("Bewegungstyp nicht erkannt")
        End If
        getMovType = returnType
    End Function

    ''' <summary>
    ''' Returns the keyword of mMovType. The parsers compare the first run of capital letters in an
    ''' edited row with it, so editing the view text cannot change the kind of a block. Kinds
    ''' without a case, such as the S* kinds, throw.
    ''' </summary>
    Public Function getMoveName() As String
        Dim returnStr As String
        Select Case mMovType
            Case movTypes.Ptp
                returnStr = "PTP"
            Case movTypes.Lin
                returnStr = "LIN"
            Case movTypes.Circ
                returnStr = "CIR"
            Case movTypes.Kptp
                returnStr = "KPTP"
            Case movTypes.Klin
                returnStr = "KLIN"
            Case movTypes.Kcirc
                returnStr = "KCIR"
            Case movTypes.LinSuchen
                returnStr = "LIN SUCHEN"
            Case movTypes.Sprung
                returnStr = "GOTO Label"
            Case movTypes.Label
                returnStr = "Label"
            Case movTypes.Comment
                returnStr = "--"
            Case movTypes.Folgenstart
                returnStr = "Warte auf Folgenstart"
            Case movTypes.Expert
                returnStr = "VEXPERT"
            Case Else
                Throw New Exception("Fremder MovType in getMoveName()")
        End Select
        getMoveName = returnStr
    End Function

    ''' <summary>
    ''' Returns the view text between "FOLD" and ";%", trimmed; the default PTP line gives "PTP
    ''' VB=100% VE=0% ACC=100% Wzg=1 SPSTrig=0[1/100s]". Expert rows get "VEXPERT " in front, which
    ''' parseExpertRow looks for when the edited row comes back. Without ";%", everything after
    ''' "FOLD" is returned untrimmed.
    ''' </summary>
    Public Function getShortMovRow() As String
        Dim returnString As String
        Dim foldPos As Integer
        Dim semiFoldPercent As Integer
        returnString = ""
        foldPos = mSrcUnit.mStartLine.IndexOf("FOLD")
        semiFoldPercent = mSrcUnit.mStartLine.IndexOf(";%")
        If mMovType = movTypes.Expert Then
            returnString = "VEXPERT "
        End If
        If semiFoldPercent > -1 Then
            returnString = returnString & mSrcUnit.mStartLine.Substring(foldPos + 4, semiFoldPercent - foldPos - 4).Trim()
        Else
            returnString = returnString & mSrcUnit.mStartLine.Substring(foldPos + 4)
        End If
        getShortMovRow = returnString

    End Function

    ''' <summary>
    ''' pos is zero-based and counts only children whose getSpsType is not -1. For children A, B and
    ''' C where only B returns -1, pos 1 yields C. pos itself is not changed despite ByRef, and
    ''' Nothing is returned when there are fewer such children.
    ''' </summary>
    Public Function getSpsSrcUnitAt(ByRef pos As Integer) As SrcUnit
        'returns at position pos  mSrcUnit.mSrcUnits which are countet only if
        'they are SPS-SRC-UNITS
        Dim spsCounter As Integer

        spsCounter = -1
        For Each curSrcUnit As SrcUnit In mSrcUnit.mSrcUnits
            If mSpsUnit.getSpsType(curSrcUnit.mStartLine) <> -1 Then
                spsCounter = spsCounter + 1
                If spsCounter = pos Then
                    getSpsSrcUnitAt = curSrcUnit
                    Exit Function
                End If
            End If
        Next
        'im Erfolgsfall wird via Return verlassen
        'wenn wir hier sind ist die gewünschte Indexzahl
        'im mSpsUnit.mSrcUnits - Array nicht vorhanden
        getSpsSrcUnitAt = Nothing
    End Function

    ''' <summary>
    ''' Inserts aSpsSrcUnit into mSrcUnit.mSrcUnits so that the getInsertOrder values stay
    ''' ascending. It starts from index pos (the selected child, or -1 for none) and writes the
    ''' index it used back into pos. An equal order goes right after pos, a higher order searches
    ''' forward and a lower order searches backward.
    ''' </summary>
    Public Function insertSrcUnitAt(ByRef pos As Integer, _
                                    ByVal aSpsSrcUnit As SrcUnit, _
                                    ByVal aInsertOrder As Integer) As Boolean

        Dim spsInsertOrder As Integer
        Dim i1 As Integer
        Dim curIndex As Integer
        ' Covers an empty child list and a list holding a single entry; the new unit becomes the
        ' first child and pos becomes 0.
        If mSrcUnit.mSrcUnits.Count < 2 Then
            'ein leere Liste ist oder nur ein Kopf ist vorhanden
            mSrcUnit.mSrcUnits.Insert(0, aSpsSrcUnit)
            pos = 0
            insertSrcUnitAt = True
            Exit Function
        End If
        spsInsertOrder = 0
        ' With pos = -1 the reference order stays 0. A positive aInsertOrder then takes the
        ' forward search below, whose start index -1 is raised to 0.
        If pos <> -1 Then
            spsInsertOrder = mSpsUnit.getInsertOrder(CType(mSrcUnit.mSrcUnits(pos), SrcUnit).mStartLine)
        Else
            'pos ist ungültig,d.h. kein SPS-Satz war bei der 
            'Bewegungsauswahl angewählt
        End If
        'Wir gehen die Zeilen aufsteigend nach oben durch
        'und suchen die erste Zeile, die eine niedrigere Insert-Order hat
        'ein darüber eingefügter SrcUnit bleibt sauber sortiert
        i1 = 0
        ' Same order as the selected child: the unit goes directly after it. With pos = -1 and
        ' aInsertOrder 0, that is index 0.
        If spsInsertOrder = aInsertOrder Then
            mSrcUnit.mSrcUnits.Insert(pos + 1, aSpsSrcUnit)
            pos = pos + 1
            insertSrcUnitAt = True
            Exit Function
        ElseIf aInsertOrder > spsInsertOrder Then
            ' The loop stops at Count-2, so the last child is never passed, and the unit goes
            ' before the first child whose order is at least aInsertOrder. Example: orders 1, 3, 5
            ' followed by a last child, pos 0 and aInsertOrder 4. Indexes 0 and 1 are lower and
            ' index 2 holds 5, so the unit is inserted at 2 and pos becomes 2.
            For i1 = pos To mSrcUnit.mSrcUnits.Count - 2
                'hinter der letzten Sps-Zeile dürfen Kopf und footer als unsichtbare Zeilen hängen
                curIndex = i1
                If curIndex < 0 Then
                    curIndex = 0
                End If
                spsInsertOrder = mSpsUnit.getInsertOrder(CType(mSrcUnit.mSrcUnits(curIndex), SrcUnit).mStartLine)
                If spsInsertOrder >= aInsertOrder Then
                    mSrcUnit.mSrcUnits.Insert(curIndex, aSpsSrcUnit)
                    pos = curIndex
                    insertSrcUnitAt = True
                    Exit Function
                End If
            Next
            'wenn kein oberer Eintrag gefunden wurde kann aInsertOrder der Größte sein
            mSrcUnit.mSrcUnits.Insert(i1, aSpsSrcUnit)
            pos = i1
            insertSrcUnitAt = True
            Exit Function
        ElseIf aInsertOrder < spsInsertOrder Then
            ' Walks back from pos and inserts after the first child whose order is at most
            ' aInsertOrder. Example: orders 1, 3, 5, pos 2 and aInsertOrder 2. 5 and 3 are higher
            ' and 1 at index 0 matches, so the unit goes to index 1 and pos becomes 1.
            For i1 = pos To 0 Step -1
                spsInsertOrder = mSpsUnit.getInsertOrder(CType(mSrcUnit.mSrcUnits(i1), SrcUnit).mStartLine)
                If spsInsertOrder <= aInsertOrder Then
                    mSrcUnit.mSrcUnits.Insert(i1 + 1, aSpsSrcUnit)
                    pos = i1 + 1
                    insertSrcUnitAt = True
                    Exit Function
                End If
            Next
            'wenn kein unterer Eintrag gefunden wurde dann kann aInsertOrder der kleinste sein
            mSrcUnit.mSrcUnits.Insert(0, aSpsSrcUnit)
            pos = 0
            insertSrcUnitAt = True
            Exit Function
        Else
            insertSrcUnitAt = False
        End If
    End Function

    ''' <summary>
    ''' Rebuilds mParas from the "%P" list of the start line; "%P 1:2, 2: VB=, 3:1750, 4:[mm/s]"
    ''' yields "2", "VB=", "1750", "[mm/s]". The list is cleared first, so a non-comment block
    ''' without "%P" ends with an empty mParas, which updateFooter and setMovValuesOfSrcUnit treat
    ''' as nothing to do. Always returns True.
    ''' </summary>
    Public Function getMovValuesOfSrcUnit() As Boolean
        Dim valueAllowChars As String = "0123456789"
        Dim curValue As New System.Text.StringBuilder
        Dim validPara As String
        Dim spsPos As Integer
        mSrcUnit.mParas.Clear()

        'Trennungen nach "%P" finden und Werte zuweisen
        spsPos = mSrcUnit.mStartLine.IndexOf("%P")
        validPara = ""

        ' Comment blocks take everything after the first ", 2:" verbatim, commas included. This
        ' gives "Comment:" and the text, or "Comment:" and an empty string when ", 2:" is absent.
        If mMovType = movTypes.Comment Then
            mSrcUnit.mParas.Add("Comment:")
            spsPos = mSrcUnit.mStartLine.IndexOf(", 2:")
            If spsPos > 0 Then
                spsPos = spsPos + 4
                For spsPos = spsPos To mSrcUnit.mStartLine.Length - 1
                    validPara = validPara & mSrcUnit.mStartLine(spsPos)
                Next
            End If
            mSrcUnit.mParas.Add(validPara)
        ElseIf spsPos > 0 Then
            ' Each pass reads one parameter: skip to the next digit (its number), then to its
            ' colon, over the spaces after it, then collect up to the next comma. A value may
            ' contain digits, because the digit search starts at the comma that ended the previous
            ' value.
            spsPos = spsPos + 2
            While spsPos < mSrcUnit.mStartLine.Length
                curValue = New System.Text.StringBuilder(20)
                For spsPos = spsPos To mSrcUnit.mStartLine.Length - 1
                    If valueAllowChars.Contains(mSrcUnit.mStartLine(spsPos)) Then
                        Exit For
                    End If
                Next
                For spsPos = spsPos To mSrcUnit.mStartLine.Length - 1
                    If mSrcUnit.mStartLine(spsPos) = ":" Then
                        Exit For
                    End If
                Next
                ' The loop starts one past the colon, so "2: VB=" yields "VB=" without the space.
                For spsPos = spsPos + 1 To mSrcUnit.mStartLine.Length - 1
                    If (mSrcUnit.mStartLine(spsPos) <> " ") Then
                        Exit For
                    End If
                Next
                ' An empty slot such as "16: , 17:0" gives "", because the first non-space
                ' character after the colon is already the comma.
                For spsPos = spsPos To mSrcUnit.mStartLine.Length - 1
                    If (mSrcUnit.mStartLine(spsPos) = ",") Then
                        Exit For
                    End If
                    curValue.Append(mSrcUnit.mStartLine(spsPos))
                Next
                ' Each pass adds one entry, so the entry index is the parameter number minus one
                ' as long as the numbers run 1, 2, 3 without gaps.
                mSrcUnit.mParas.Add(curValue.ToString)
            End While
        End If
        getMovValuesOfSrcUnit = True
    End Function

    ''' <summary>
    ''' Reads the two point numbers stored after "17:" and "18:"; for LIN SUCHEN they sit one
    ''' position later, and from archive type 128 up two positions later again. These are the slots
    ''' where updateFooter stores actingMovPoint1 and actingMovPoint2. Digits and minus signs are
    ''' taken, so "17:4, 18:5" gives "4" with point2 "5", and "17:3, 18:-1" gives "3" with point2
    ''' "-1".
    ''' </summary>
    Public Function getPoints(Optional ByRef point2 As String = "") As String
        Dim valueAllowChars As String = "-0123456789"
        Dim spsPos As Integer
        Dim point As String
        Dim point1RefIndex As String
        Dim point2RefIndex As String

        point2 = ""
        point1RefIndex = "17:"
        point2RefIndex = "18:"
        If mMovType = MovUnit.movTypes.LinSuchen Then      'LIN-SUCHEN hat einen Parameter mehr
            point1RefIndex = "18:"
            point2RefIndex = "19:"
        End If

        If mArchivType >= 128 Then
            point1RefIndex = "19:"
            point2RefIndex = "20:"
            If mMovType = MovUnit.movTypes.LinSuchen Then
                point1RefIndex = "20:"
                point2RefIndex = "21:"
            End If
        End If

        point = ""
        spsPos = mSrcUnit.mStartLine.IndexOf(point1RefIndex)
        If spsPos > 0 Then
            ' Skips the three characters of the marker, such as "17:".
            spsPos = spsPos + 3
            For spsPos = spsPos To mSrcUnit.mStartLine.Length - 1
                If Not valueAllowChars.Contains(mSrcUnit.mStartLine(spsPos)) Then
                    Exit For
                End If
                point = point & mSrcUnit.mStartLine(spsPos)
            Next
        Else
            Throw New Exception(MyLocals.MUCoordnotFound)
        End If

        spsPos = mSrcUnit.mStartLine.IndexOf(point2RefIndex)
        If spsPos > 0 Then
            spsPos = spsPos + 3
            For spsPos = spsPos To mSrcUnit.mStartLine.Length - 1
                If Not valueAllowChars.Contains(mSrcUnit.mStartLine(spsPos)) Then
                    Exit For
                End If
                point2 = point2 & mSrcUnit.mStartLine(spsPos)
            Next
        Else
            Throw New Exception(MyLocals.MUCoord2notFound)
        End If

        ' Only an empty first point is an error; an empty second point, as in "18: ", is returned
        ' as "".
        If (point = "") Then
            Throw New Exception(MyLocals.MUNoPoint1)
        End If
        getPoints = point
    End Function

    ''' <summary>
    ''' Rewrites the start line from "%P 1:" on using mParas and keeps everything before it, the
    ''' FOLD view text and the ";%" header, as it is. The view text itself is refreshed separately
    ''' by createViewPart. An empty mParas leaves the line unchanged.
    ''' </summary>
    Public Function setMovValuesOfSrcUnit() As Boolean
        'Nur die Werte hinter "%P" werden ersetzt
        Dim parseRegEx As Regex
        Dim parsePers() As String
        Dim i1 As Integer
        Dim Ansteuerzeichen As String
        If mSrcUnit.mParas.Count = 0 Then
            setMovValuesOfSrcUnit = True
            Exit Function
        End If
        ' Allows spaces between "%P" and "1:"; the rebuilt line always uses "%P 1:".
        parseRegEx = New Regex("%P\s*1:")
        'merken was vor "%P 1:" steht
        parsePers = parseRegEx.Split(mSrcUnit.mStartLine)
        'Wenn %P1: nicht da oder 'mParas' ist leer
        If parsePers.Length = 2 Then
            mSrcUnit.mStartLine = parsePers(0) & "%P 1:"
        Else
            If mMovType = movTypes.Expert Then
                mSrcUnit.mStartLine = "   ;FOLD " & mSrcUnit.mParas(0) & " ;%{PSE}%MKUKATPVW,%CUSER,%VEXPERT"
            End If
            setMovValuesOfSrcUnit = True
            Exit Function
        End If

        Ansteuerzeichen = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"

        'restzeile mit neuen Werten füllen
        mSrcUnit.mStartLine = mSrcUnit.mStartLine & mSrcUnit.mParas(0) & ", "
        ' i1 is the parameter number and mParas(i1 - 1) its value. Values starting with a capital
        ' letter, such as "VB=" or "Wzg=", get a leading space except in comments, and an empty
        ' value is written as a single space. For PTP, "1", "VB=", "100", "%" becomes "%P 1:1, 2:
        ' VB=, 3:100, 4:%", and an empty mParas(15) becomes "16: ". This matches the layout
        ' getMovValuesOfSrcUnit reads back.
        For i1 = 2 To mSrcUnit.mParas.Count
            mSrcUnit.mStartLine = mSrcUnit.mStartLine & i1 & ":"
            If mSrcUnit.mParas(i1 - 1).Length > 0 Then
                If Ansteuerzeichen.Contains(mSrcUnit.mParas(i1 - 1)(0)) AndAlso mMovType <> movTypes.Comment Then
                    mSrcUnit.mStartLine = mSrcUnit.mStartLine & " "
                End If
                mSrcUnit.mStartLine = mSrcUnit.mStartLine & mSrcUnit.mParas(i1 - 1)
            Else
                mSrcUnit.mStartLine = mSrcUnit.mStartLine & " "
            End If
            ' The separator is left off after the last parameter.
            If i1 < mSrcUnit.mParas.Count Then
                mSrcUnit.mStartLine = mSrcUnit.mStartLine & ", "
            End If
        Next
        setMovValuesOfSrcUnit = True
    End Function


    ''' <summary>
    ''' Shared by the PTP, KPTP, LIN, CIR, KLIN and KCIR views, built from mParas(1) to mParas(15).
    ''' The default PTP parameters give " VB=100% VE=0% ACC=100% Wzg=1 SPSTrig=0[1/100s] ", which
    ''' createViewRow trims after the keyword is put in front. mParas(15) is where updateFooter
    ''' stores the flag letters when mArchivType is below 128, so they show at the end of the view
    ''' text.
    ''' </summary>
    Public Overridable Function createMovViewPart() As String
        Dim mString As String
        mString = ""
        mString = mString & " " & mSrcUnit.mParas(1) & mSrcUnit.mParas(2) & mSrcUnit.mParas(3)
        mString = mString & " " & mSrcUnit.mParas(4) & mSrcUnit.mParas(5) & mSrcUnit.mParas(6)
        mString = mString & " " & mSrcUnit.mParas(7) & mSrcUnit.mParas(8) & mSrcUnit.mParas(9)
        mString = mString & " " & mSrcUnit.mParas(10) & mSrcUnit.mParas(11)
        mString = mString & " " & mSrcUnit.mParas(12) & mSrcUnit.mParas(13) & mSrcUnit.mParas(14)
        mString = mString & " " & mSrcUnit.mParas(15)         'SPSTrig
        createMovViewPart = mString
    End Function

    ''' <summary>
    ''' The keyword in front has to equal getMoveName; otherwise the parsers reject the row when it
    ''' is edited and parsed again.
    ''' </summary>
    Public Function createPtpViewPart() As String
        Dim mString As String
        mString = "PTP" & createMovViewPart()
        createPtpViewPart = mString
    End Function

    Public Function createKptpViewPart() As String
        Dim mString As String
        mString = "KPTP" & createMovViewPart()
        createKptpViewPart = mString
    End Function


    ''' <summary>
    ''' Any kind other than Lin is shown as "CIR".
    ''' </summary>
    Public Function createLinCirViewPart() As String
        Dim mString As String
        mString = ""
        If mMovType = movTypes.Lin Then
            mString = "LIN"
        Else
            mString = "CIR"
        End If
        mString = mString & createMovViewPart()
        createLinCirViewPart = mString
    End Function

    ''' <summary>
    ''' Any kind other than Klin is shown as "KCIR".
    ''' </summary>
    Public Function createKlinKcirViewPart() As String
        Dim mString As String
        mString = ""
        If mMovType = movTypes.Klin Then
            mString = "KLIN"
        Else
            mString = "KCIR"
        End If
        mString = mString & createMovViewPart()
        createKlinKcirViewPart = mString
    End Function
    ''' <summary>
    ''' Builds the view text from the LIN SUCHEN layout of mParas; the default parameters give "LIN
    ''' SUCHEN VB=1750[mm/s] Wzg=1 Fern=M99 Vred=10% Nah=M5". The codes in mParas(7) and mParas(13)
    ''' turn "1" back into "E" and anything else into "M", the reverse of parseLinSuchenValues.
    ''' mParas(16) is where updateFooter puts the flag letters for LIN SUCHEN below archive type
    ''' 128.
    ''' </summary>
    Public Overridable Function createLinSuchenViewPart() As String
        Dim mString As String
        mString = "LIN SUCHEN"
        mString = mString & " " & mSrcUnit.mParas(1) & mSrcUnit.mParas(2) & mSrcUnit.mParas(3)
        mString = mString & " " & mSrcUnit.mParas(4) & mSrcUnit.mParas(5)
        mString = mString & " " & mSrcUnit.mParas(6)     'Fern
        If mSrcUnit.mParas(7) = "1" Then
            mString = mString & "E"
        Else
            mString = mString & "M"
        End If
        mString = mString & mSrcUnit.mParas(8)
        mString = mString & " " & mSrcUnit.mParas(9) & mSrcUnit.mParas(10) & mSrcUnit.mParas(11)
        mString = mString & " " & mSrcUnit.mParas(12)     'Nah
        If mSrcUnit.mParas(13) = "1" Then
            mString = mString & "E"
        Else
            mString = mString & "M"
        End If
        mString = mString & mSrcUnit.mParas(14)
        mString = mString & " " & mSrcUnit.mParas(16)
        createLinSuchenViewPart = mString
    End Function

    ''' <summary>
    ''' Turns the stored condition code back into text, the reverse of parseSprungValues. "GOTO
    ''' Label", "3", "=", "3", "12" gives "GOTO Label 3 = E12", while codes 1 and 2 show EIN or AUS
    ''' without a number. A code outside 1 to 8 throws.
    ''' </summary>
    Public Overridable Function createSprungViewPart() As String
        Dim mString As String
        mString = "GOTO Label "
        mString = mString & mSrcUnit.mParas(1) & " = "
        Select Case mSrcUnit.mParas(3)
            Case "1"
                mString = mString & "EIN"
            Case "2"
                mString = mString & "AUS"
            Case "3"
                mString = mString & "E" & mSrcUnit.mParas(4)
            Case "4"
                mString = mString & "A" & mSrcUnit.mParas(4)
            Case "5"
                mString = mString & "M" & mSrcUnit.mParas(4)
            Case "6"
                mString = mString & "F" & mSrcUnit.mParas(4)
            Case "7"
                mString = mString & "T" & mSrcUnit.mParas(4)
            Case "8"
                mString = mString & "S" & mSrcUnit.mParas(4)
            Case Else
                Throw New Exception(MyLocals.MUWrongPara)
        End Select

        createSprungViewPart = mString
    End Function

    ''' <summary>
    ''' Produces "Label 1" and similar, the form parseLabelValues reads back.
    ''' </summary>
    Public Function createLabelViewPart() As String
        Dim mString As String
        mString = "Label " & mSrcUnit.mParas(1)
        createLabelViewPart = mString
    End Function
    ''' <summary>
    ''' Wraps the text in "-- " and " --", the delimiters parseCommentValues looks for.
    ''' </summary>
    Public Function createCommentViewPart() As String
        Dim mString As String
        mString = "-- " & mSrcUnit.mParas(1) & " --"
        createCommentViewPart = mString
    End Function

    ''' <summary>
    ''' Chooses the view text by kind and trims it. Kinds without a case, such as Expert and the S*
    ''' kinds, yield an empty string.
    ''' </summary>
    Public Function createViewRow() As String
        Dim Row As String
        Row = ""
        Select Case mMovType
            Case movTypes.Ptp
                Row = createPtpViewPart()
            Case movTypes.Kptp
                Row = createKptpViewPart()
            Case movTypes.Lin
                Row = createLinCirViewPart()
            Case movTypes.Circ
                Row = createLinCirViewPart()
            Case movTypes.Klin
                Row = createKlinKcirViewPart()
            Case movTypes.Kcirc
                Row = createKlinKcirViewPart()
            Case movTypes.LinSuchen
                Row = createLinSuchenViewPart()
            Case movTypes.Sprung
                Row = createSprungViewPart()
            Case movTypes.Label
                Row = createLabelViewPart()
            Case movTypes.Comment
                Row = createCommentViewPart()
            Case movTypes.Folgenstart
                Row = "Warte auf Folgenstart"
        End Select
        createViewRow = Row.Trim()
    End Function

    ''' <summary>
    ''' Writes the view text computed from mParas into the start line, so it belongs after every
    ''' change to mParas. Always returns True.
    ''' </summary>
    Public Function createViewPart() As Boolean
        Dim Row As String
        Row = createViewRow()
        Call updateViewPart(Row)
        createViewPart = True
    End Function

    ''' <summary>
    ''' Checks an edited PTP row token by token and returns the mParas layout: "1", "VB=", VB, "%",
    ''' "VE=", VE, "%", "ACC=", ACC, "%", "Wzg=", Wzg value, "SPSTrig=", delay, "[1/100s]",
    ''' "MOVE_TYPE", "#PTP_MOTION". "PTP VB=50% VE=0% ACC=100% Wzg=2 SPSTrig=0[1/100s]" is accepted.
    ''' Keys are compared case-sensitively, and each mismatch throws its own MyLocals message.
    ''' </summary>
    Public Overridable Function parsePtpValues(ByVal aRow As String) As List(Of String)
        'Ptp 2.1, 3.%, 4.0, 6.%, 7.100, 8.%, 10.1, 11.%, 12.0, 14.%, 15.0, 16.%, 17.1, 18.%, 19.1
        Dim valueAllowChars As String = "0123456789"
        Dim Ansteuerzeichen As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        Dim Parameter As List(Of String)

        Dim index As Integer
        Dim curValue As String
        Parameter = New List(Of String)

        index = 0
        ' Finds the first capital A to Z. The keyword is the run of capitals from there, so "PTP"
        ' ends at the following space.
        For index = 0 To aRow.Length - 1
            If Ansteuerzeichen.Contains(aRow(index)) Then
                Exit For
            End If
        Next

        curValue = ""
        For index = index To aRow.Length - 1
            If Not Ansteuerzeichen.Contains(aRow(index)) Then
                Exit For
            End If
            curValue = curValue & aRow(index)
        Next

        ' "1" is the parameter 1 value of PTP blocks, as in the template line "%P 1:1".
        If curValue <> getMoveName() Then
            Throw New Exception(MyLocals.MUNoTypeChange)
        Else
            Parameter.Add("1")
        End If


        For index = index To aRow.Length - 1
            If aRow(index) <> " " Then
                Exit For
            End If
        Next
        curValue = ""
        ' Collects up to and including "=", so the key must be followed directly by the sign, with
        ' no space in between.
        For index = index To aRow.Length - 1
            If aRow(index) = "=" Then
                curValue = curValue & "="
                Exit For
            Else
                curValue = curValue & aRow(index)
            End If
        Next

        If curValue <> "VB=" Then
            Throw New Exception(MyLocals.MUVbExp)
        Else
            Parameter.Add(curValue)
        End If

        ' Steps past the "=" before reading digits.
        index = index + 1

        'VB
        curValue = ""
        For index = index To aRow.Length - 1
            If valueAllowChars.Contains(aRow(index)) = False Then
                Exit For
            Else
                curValue = curValue & aRow(index)
            End If
        Next
        ' Only a run of digits is taken, and mSpsUnit.parseInteger gets the bounds 1 and 100. A
        ' sign or decimal point ends the run, and the rest then fails the unit check below, as
        ' "50.5%" leaves ".5%".
        curValue = mSpsUnit.parseInteger(curValue, 1, 100)
        Parameter.Add(curValue)
        'Prozent
        curValue = ""
        ' The unit is everything up to the next space, so "50%" leaves exactly "%", while "50 %"
        ' leaves "" and throws.
        For index = index To aRow.Length - 1
            If aRow(index) = " " Then
                Exit For
            Else
                curValue = curValue & aRow(index)
            End If
        Next
        If curValue <> "%" Then
            Throw New Exception(MyLocals.MUooExp) '("V B Prozent erwartet")
        Else
            Parameter.Add(curValue)
        End If

        'Lücke
        curValue = ""
        For index = index To aRow.Length - 1
            If aRow(index) <> " " Then
                Exit For
            End If
        Next

        'VE
        curValue = ""
        For index = index To aRow.Length - 1
            If aRow(index) = "=" Then
                curValue = curValue & "="
                Exit For
            Else
                curValue = curValue & aRow(index)
            End If
        Next

        If curValue <> "VE=" Then
            Throw New Exception(MyLocals.MUVeExp)
        Else
            Parameter.Add(curValue)
        End If

        index = index + 1
        curValue = ""
        For index = index To aRow.Length - 1
            If valueAllowChars.Contains(aRow(index)) = False Then
                Exit For
            Else
                curValue = curValue & aRow(index)
            End If
        Next
        ' VE allows 0, unlike VB and ACC, which start at 1.
        curValue = mSpsUnit.parseInteger(curValue, 0, 100)
        Parameter.Add(curValue)
        'Prozent
        curValue = ""
        For index = index To aRow.Length - 1
            If aRow(index) = " " Then
                Exit For
            Else
                curValue = curValue & aRow(index)
            End If
        Next
        If curValue <> "%" Then
            Throw New Exception(MyLocals.MUooExp)
        Else
            Parameter.Add(curValue)
        End If

        'Lücke
        curValue = ""
        For index = index To aRow.Length - 1
            If aRow(index) <> " " Then
                Exit For
            End If
        Next

        'ACC
        curValue = ""
        For index = index To aRow.Length - 1
            If aRow(index) = "=" Then
                curValue = curValue & "="
                Exit For
            Else
                curValue = curValue & aRow(index)
            End If
        Next
        If curValue <> "ACC=" Then
            Throw New Exception(MyLocals.MUAccExp)
        Else
            Parameter.Add(curValue)
        End If

        index = index + 1
        curValue = ""
        For index = index To aRow.Length - 1
            If valueAllowChars.Contains(aRow(index)) = False Then
                Exit For
            Else
                curValue = curValue & aRow(index)
            End If
        Next
        curValue = mSpsUnit.parseInteger(curValue, 1, 100)
        Parameter.Add(curValue)
        'Prozent
        curValue = ""
        For index = index To aRow.Length - 1
            If aRow(index) = " " Then
                Exit For
            Else
                curValue = curValue & aRow(index)
            End If
        Next
        If curValue <> "%" Then
            Throw New Exception(MyLocals.MUooExp)
        Else
            Parameter.Add(curValue)
        End If

        'Lücke
        curValue = ""
        For index = index To aRow.Length - 1
            If aRow(index) <> " " Then
                Exit For
            End If
        Next

        'Wzg
        curValue = ""
        For index = index To aRow.Length - 1
            If aRow(index) = "=" Then
                curValue = curValue & "="
                Exit For
            Else
                curValue = curValue & aRow(index)
            End If
        Next
        If curValue <> "Wzg=" Then
            Throw New Exception(MyLocals.MUWzgExp)
        Else
            Parameter.Add(curValue)
        End If
        index = index + 1
        curValue = ""
        For index = index To aRow.Length - 1
            If valueAllowChars.Contains(aRow(index)) = False Then
                Exit For
            Else
                curValue = curValue & aRow(index)
            End If
        Next
        ' The Wzg value must be 0 to 32 and has no unit after it.
        curValue = mSpsUnit.parseInteger(curValue, 0, 32)
        Parameter.Add(curValue)

        'Lücke
        curValue = ""
        For index = index To aRow.Length - 1
            If aRow(index) <> " " Then
                Exit For
            End If
        Next

        'SPSTrig
        For index = index To aRow.Length - 1
            If aRow(index) = "=" Then
                curValue = curValue & "="
                Exit For
            Else
                curValue = curValue & aRow(index)
            End If
        Next
        If curValue <> "SPSTrig=" Then
            Throw New Exception(MyLocals.MUSpstrigExp)
        Else
            Parameter.Add(curValue)
        End If

        index = index + 1
        curValue = ""
        For index = index To aRow.Length - 1
            If valueAllowChars.Contains(aRow(index)) = False Then
                Exit For
            Else
                curValue = curValue & aRow(index)
            End If
        Next
        ' The SPSTrig delay must be 0 to 100 and must be followed by "[1/100s]".
        curValue = mSpsUnit.parseInteger(curValue, 0, 100)
        Parameter.Add(curValue)

        curValue = ""
        For index = index To aRow.Length - 1
            If aRow(index) = " " Then
                Exit For
            Else
                curValue = curValue & aRow(index)
            End If
        Next

        If curValue <> "[1/100s]" Then
            Throw New Exception(MyLocals.SU10sExp)    ' "SPS-Triggerabbruch in 1/100s Sekunden" erwartet")
        Else
            Parameter.Add(curValue)
        End If

        ' The two closing entries are markers. parseMovValues copies all entries except these two
        ' into mParas.
        Parameter.Add("MOVE_TYPE")
        Parameter.Add("#PTP_MOTION")
        parsePtpValues = Parameter
    End Function

    ''' <summary>
    ''' Same token scheme as parsePtpValues, with "2" for LIN or "3" for CIR as parameter 1 (the
    ''' template lines use "%P 1:2" and "%P 1:3"). VB runs from 1 to 2000 and is followed by
    ''' "[mm/s]", and the last marker is "#PATH_MOTION".
    ''' </summary>
    Public Overridable Function parseLinCirValues(ByVal aRow As String) As List(Of String)
        'Lin 2.3, 3.%, 4.0, 6.%, 7.100, 8.%, 10.1, 11.%, 12.0, 14.%, 15.0, 16.%, 17.1, 18.%, 19.1
        Dim validPara As String = "0123456789"
        Dim ansteuerZeichen As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        Dim Position As Integer
        Dim parameter As String
        Dim mString As List(Of String)
        mString = New List(Of String)
        Position = 0

        For Position = 0 To aRow.Length - 1
            If ansteuerZeichen.Contains(aRow(Position)) = True Then
                Exit For
            End If
        Next

        parameter = ""
        For Position = Position To aRow.Length - 1
            If ansteuerZeichen.Contains(aRow(Position)) = False Then
                Exit For
            Else
                parameter = parameter & aRow(Position)
            End If
        Next
        If parameter <> getMoveName() Then
            Throw New Exception(MyLocals.MUNoTypeChange)
        End If

        If mMovType = movTypes.Lin Then
            mString.Add("2")
        ElseIf mMovType = movTypes.Circ Then
            mString.Add("3")
        End If
        For Position = Position To aRow.Length - 1
            If aRow(Position) <> " " Then
                Exit For
            End If
        Next
        parameter = ""
        For Position = Position To aRow.Length - 1
            If aRow(Position) = "=" Then
                parameter = parameter & "="
                Exit For
            Else
                parameter = parameter & aRow(Position)
            End If
        Next

        If parameter <> "VB=" Then
            Throw New Exception(MyLocals.MUVbExp)
        Else
            mString.Add(parameter)
        End If

        Position = Position + 1
        parameter = ""
        For Position = Position To aRow.Length - 1
            If validPara.Contains(aRow(Position)) = False Then
                Exit For
            Else
                parameter = parameter & aRow(Position)
            End If
        Next

        ' Path speed bounds here are 1 to 2000, instead of the percentage bounds 1 to 100 used for
        ' PTP.
        parameter = mSpsUnit.parseInteger(parameter, 1, 2000)

        mString.Add(parameter)

        parameter = ""
        For Position = Position To aRow.Length - 1
            If aRow(Position) = " " Then
                Exit For
            Else
                parameter = parameter & aRow(Position)
            End If
        Next

        If parameter <> "[mm/s]" Then
            Throw New Exception(MyLocals.MUmmsExp)
        Else
            mString.Add(parameter)
        End If

        parameter = ""
        For Position = Position To aRow.Length - 1
            If aRow(Position) <> " " Then
                Exit For
            End If
        Next

        parameter = ""
        For Position = Position To aRow.Length - 1
            If aRow(Position) = "=" Then
                parameter = parameter & "="
                Exit For
            Else
                parameter = parameter & aRow(Position)
            End If
        Next
        If parameter <> "VE=" Then
            Throw New Exception(MyLocals.MUVeExp)
        Else
            mString.Add(parameter)
        End If

        Position = Position + 1
        parameter = ""
        For Position = Position To aRow.Length - 1
            If validPara.Contains(aRow(Position)) = False Then
                Exit For
            Else
                parameter = parameter & aRow(Position)
            End If
        Next
        parameter = mSpsUnit.parseInteger(parameter, 0, 100)

        mString.Add(parameter)

        parameter = ""
        For Position = Position To aRow.Length - 1
            If aRow(Position) = " " Then
                Exit For
            Else
                parameter = parameter & aRow(Position)
            End If
        Next

        If (parameter <> "%") Then
            Throw New Exception(MyLocals.MUooExp)
        Else
            mString.Add(parameter)
        End If

        parameter = ""
        For Position = Position To aRow.Length - 1
            If aRow(Position) <> " " Then
                Exit For
            End If
        Next

        parameter = ""
        For Position = Position To aRow.Length - 1
            If aRow(Position) = "=" Then
                parameter = parameter & "="
                Exit For
            Else
                parameter = parameter & aRow(Position)
            End If
        Next
        If parameter <> "ACC=" Then
            Throw New Exception(MyLocals.MUAccExp)
        Else
            mString.Add(parameter)
        End If

        Position = Position + 1
        parameter = ""
        For Position = Position To aRow.Length - 1
            If validPara.Contains(aRow(Position)) = False Then
                Exit For
            Else
                parameter = parameter & aRow(Position)
            End If
        Next
        parameter = mSpsUnit.parseInteger(parameter, 1, 100)
        mString.Add(parameter)

        parameter = ""
        For Position = Position To aRow.Length - 1
            If aRow(Position) = " " Then
                Exit For
            Else
                parameter = parameter & aRow(Position)
            End If
        Next
        If (parameter <> "%") Then
            Throw New Exception(MyLocals.MUooExp)
        Else
            mString.Add(parameter)
        End If

        parameter = ""
        For Position = Position To aRow.Length - 1
            If aRow(Position) <> " " Then
                Exit For
            End If
        Next

        parameter = ""
        For Position = Position To aRow.Length - 1
            If aRow(Position) = "=" Then
                parameter = parameter & "="
                Exit For
            Else
                parameter = parameter & aRow(Position)
            End If
        Next
        If parameter <> "Wzg=" Then
            Throw New Exception(MyLocals.MUWzgExp)
        Else
            mString.Add(parameter)
        End If

        Position = Position + 1
        parameter = ""
        For Position = Position To aRow.Length - 1
            If validPara.Contains(aRow(Position)) = False Then
                Exit For
            Else
                parameter = parameter & aRow(Position)
            End If
        Next
        parameter = mSpsUnit.parseInteger(parameter, 0, 32)
        mString.Add(parameter)

        parameter = ""
        For Position = Position To aRow.Length - 1
            If aRow(Position) <> " " Then
                Exit For
            End If
        Next

        For Position = Position To aRow.Length - 1
            If aRow(Position) = "=" Then
                parameter = parameter & "="
                Exit For
            Else
                parameter = parameter & aRow(Position)
            End If
        Next
        If parameter <> "SPSTrig=" Then
            Throw New Exception(MyLocals.MUSpstrigExp)
        Else
            mString.Add(parameter)
        End If

        Position = Position + 1
        parameter = ""
        For Position = Position To aRow.Length - 1
            If validPara.Contains(aRow(Position)) = False Then
                Exit For
            Else
                parameter = parameter & aRow(Position)
            End If
        Next
        parameter = mSpsUnit.parseInteger(parameter, 0, 100)
        mString.Add(parameter)

        parameter = ""
        For Position = Position To aRow.Length - 1
            If aRow(Position) = " " Then
                Exit For
            Else
                parameter = parameter & aRow(Position)
            End If
        Next
        If (parameter <> "[1/100s]") Then
            Throw New Exception(MyLocals.MU100Exp)
        Else
            mString.Add(parameter)
        End If

        mString.Add("MOVE_TYPE")
        mString.Add("#PATH_MOTION")
        parseLinCirValues = mString
    End Function

    ''' <summary>
    ''' Like parseLinCirValues, but with "4" for KLIN or "5" for KCIR, and with a "Genau=" entry (0
    ''' to 300, unit "[mm]") in the slot PTP and LIN use for VE; the list ends with "#GLUE_MOTION".
    ''' Because that value lands in mParas(5), parseMovValues sets mVeFlag when Genau is not 0.
    ''' </summary>
    Public Overridable Function parseKlinKcirValues(ByVal aRow As String) As List(Of String)
        'Klin 5.3, 6.%, 7.100, 8.%, 10.1, 11.%, 12.0, 14.%, 15.0, 16.%, 17.1, 18.%, 19.2
        Dim validPara As String = "0123456789"
        Dim ansteuerZeichen As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        Dim Position As Integer
        Dim parameter As String
        Dim mString As List(Of String)
        mString = New List(Of String)
        Position = 0

        For Position = 0 To aRow.Length - 1
            If ansteuerZeichen.Contains(aRow(Position)) = True Then
                Exit For
            End If
        Next

        parameter = ""
        For Position = Position To aRow.Length - 1
            If ansteuerZeichen.Contains(aRow(Position)) = False Then
                Exit For
            Else
                parameter = parameter & aRow(Position)
            End If
        Next
        If parameter <> getMoveName() Then
            Throw New Exception(MyLocals.MUNoTypeChange)
        End If

        If mMovType = movTypes.Klin Then
            mString.Add("4")
        ElseIf mMovType = movTypes.Kcirc Then
            mString.Add("5")
        End If
        For Position = Position To aRow.Length - 1
            If aRow(Position) <> " " Then
                Exit For
            End If
        Next
        parameter = ""
        For Position = Position To aRow.Length - 1
            If aRow(Position) = "=" Then
                parameter = parameter & "="
                Exit For
            Else
                parameter = parameter & aRow(Position)
            End If
        Next

        If parameter <> "VB=" Then
            Throw New Exception(MyLocals.MUVbExp)
        Else
            mString.Add(parameter)
        End If

        Position = Position + 1
        parameter = ""
        For Position = Position To aRow.Length - 1
            If validPara.Contains(aRow(Position)) = False Then
                Exit For
            Else
                parameter = parameter & aRow(Position)
            End If
        Next

        parameter = mSpsUnit.parseInteger(parameter, 1, 2000)

        mString.Add(parameter)

        parameter = ""
        For Position = Position To aRow.Length - 1
            If aRow(Position) = " " Then
                Exit For
            Else
                parameter = parameter & aRow(Position)
            End If
        Next

        If parameter <> "[mm/s]" Then
            Throw New Exception(MyLocals.MUmmsExp)
        Else
            mString.Add(parameter)
        End If

        parameter = ""
        For Position = Position To aRow.Length - 1
            If aRow(Position) <> " " Then
                Exit For
            End If
        Next

        For Position = Position To aRow.Length - 1
            If aRow(Position) = "=" Then
                parameter = parameter & "="
                Exit For
            Else
                parameter = parameter & aRow(Position)
            End If
        Next
        ' "Genau=" is accepted in any case and is always stored in this spelling.
        parameter = parameter.ToLower
        If parameter <> "genau=" Then
            Throw New Exception(MyLocals.MUGenauExp)
        Else
            mString.Add("Genau=")
        End If

        Position = Position + 1
        parameter = ""
        For Position = Position To aRow.Length - 1
            If validPara.Contains(aRow(Position)) = False Then
                Exit For
            Else
                parameter = parameter & aRow(Position)
            End If
        Next
        parameter = mSpsUnit.parseInteger(parameter, 0, 300)

        mString.Add(parameter)

        parameter = ""
        For Position = Position To aRow.Length - 1
            If aRow(Position) = " " Then
                Exit For
            Else
                parameter = parameter & aRow(Position)
            End If
        Next

        If (parameter <> "[mm]") Then
            Throw New Exception(MyLocals.MUmmExp)
        Else
            mString.Add(parameter)
        End If

        parameter = ""
        For Position = Position To aRow.Length - 1
            If aRow(Position) <> " " Then
                Exit For
            End If
        Next

        parameter = ""
        For Position = Position To aRow.Length - 1
            If aRow(Position) = "=" Then
                parameter = parameter & "="
                Exit For
            Else
                parameter = parameter & aRow(Position)
            End If
        Next
        If parameter <> "ACC=" Then
            Throw New Exception(MyLocals.MUAccExp)
        Else
            mString.Add(parameter)
        End If

        Position = Position + 1
        parameter = ""
        For Position = Position To aRow.Length - 1
            If validPara.Contains(aRow(Position)) = False Then
                Exit For
            Else
                parameter = parameter & aRow(Position)
            End If
        Next
        parameter = mSpsUnit.parseInteger(parameter, 1, 100)
        mString.Add(parameter)

        parameter = ""
        For Position = Position To aRow.Length - 1
            If aRow(Position) = " " Then
                Exit For
            Else
                parameter = parameter & aRow(Position)
            End If
        Next
        If (parameter <> "%") Then
            Throw New Exception(MyLocals.MUooExp)
        Else
            mString.Add(parameter)
        End If

        parameter = ""
        For Position = Position To aRow.Length - 1
            If aRow(Position) <> " " Then
                Exit For
            End If
        Next

        parameter = ""
        For Position = Position To aRow.Length - 1
            If aRow(Position) = "=" Then
                parameter = parameter & "="
                Exit For
            Else
                parameter = parameter & aRow(Position)
            End If
        Next
        If parameter <> "Wzg=" Then
            Throw New Exception(MyLocals.MUWzgExp)
        Else
            mString.Add(parameter)
        End If

        Position = Position + 1
        parameter = ""
        For Position = Position To aRow.Length - 1
            If validPara.Contains(aRow(Position)) = False Then
                Exit For
            Else
                parameter = parameter & aRow(Position)
            End If
        Next
        parameter = mSpsUnit.parseInteger(parameter, 0, 32)
        mString.Add(parameter)

        parameter = ""
        For Position = Position To aRow.Length - 1
            If aRow(Position) <> " " Then
                Exit For
            End If
        Next

        For Position = Position To aRow.Length - 1
            If aRow(Position) = "=" Then
                parameter = parameter & "="
                Exit For
            Else
                parameter = parameter & aRow(Position)
            End If
        Next
        If parameter <> "SPSTrig=" Then
            Throw New Exception(MyLocals.MUSpstrigExp)
        Else
            mString.Add(parameter)
        End If

        Position = Position + 1
        parameter = ""
        For Position = Position To aRow.Length - 1
            If validPara.Contains(aRow(Position)) = False Then
                Exit For
            Else
                parameter = parameter & aRow(Position)
            End If
        Next
        parameter = mSpsUnit.parseInteger(parameter, 0, 100)
        mString.Add(parameter)

        parameter = ""
        For Position = Position To aRow.Length - 1
            If aRow(Position) = " " Then
                Exit For
            Else
                parameter = parameter & aRow(Position)
            End If
        Next
        If parameter <> "[1/100s]" Then
            Throw New Exception(MyLocals.MU100Exp)
        Else
            mString.Add(parameter)
        End If

        mString.Add("MOVE_TYPE")
        mString.Add("#GLUE_MOTION")
        parseKlinKcirValues = mString
    End Function

    ''' <summary>
    ''' Reads "LIN SUCHEN VB=... Wzg=... Fern=... Vred=...% Nah=..." and returns 17 entries: "LIN
    ''' SUCHEN", "VB=", VB, "[mm/s]", "Wzg=", Wzg, "Fern=", code, number, "Vred=", Vred, "%",
    ''' "Nah=", code, number, "MOVE_TYPE", "#PATH_MOTION". The keyword is found with IndexOf rather
    ''' than a capital-letter run because it contains a space.
    ''' </summary>
    Public Overridable Function parseLinSuchenValues(ByVal aRow As String) As List(Of String)
        'linSuchen 2.&, 3.1750, 4.[mm/s], 6.%, 7.0, 9.0, 10.1, 11.%, 12.0, 14.0, 17.10, 18.%, 19.0, 22.0, 23.18, 24.10, 26.0
        Dim validPara As String = "0123456789"
        Dim ansteuerZeichen As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        Dim Position As Integer
        Dim parameter As String
        Dim mString As List(Of String)
        Dim maxIOs As Integer
        mString = New List(Of String)

        parameter = ""
        Position = aRow.IndexOf("LIN SUCHEN")
        If Position = -1 Then
            Throw New Exception(MyLocals.MULinSuchenExp)
        Else
            mString.Add("LIN SUCHEN")
        End If

        ' Starts right after the ten characters of "LIN SUCHEN".
        For Position = Position + 10 To aRow.Length - 1
            If aRow(Position) <> " " Then
                Exit For
            End If
        Next
        parameter = ""
        For Position = Position To aRow.Length - 1
            If aRow(Position) = "=" Then
                parameter = parameter & "="
                Exit For
            Else
                parameter = parameter & aRow(Position)
            End If
        Next

        If parameter <> "VB=" Then
            Throw New Exception(MyLocals.MUVbExp)
        Else
            mString.Add(parameter)
        End If

        Position = Position + 1
        parameter = ""
        For Position = Position To aRow.Length - 1
            If validPara.Contains(aRow(Position)) = False Then
                Exit For
            Else
                parameter = parameter & aRow(Position)
            End If
        Next

        parameter = mSpsUnit.parseInteger(parameter, 1, 2000)

        mString.Add(parameter)

        parameter = ""
        For Position = Position To aRow.Length - 1
            If aRow(Position) = " " Then
                Exit For
            Else
                parameter = parameter & aRow(Position)
            End If
        Next

        If parameter <> "[mm/s]" Then
            Throw New Exception(MyLocals.MUmmsExp)
        Else
            mString.Add(parameter)
        End If

        parameter = ""
        For Position = Position To aRow.Length - 1
            If aRow(Position) <> " " Then
                Exit For
            End If
        Next

        parameter = ""
        For Position = Position To aRow.Length - 1
            If aRow(Position) = "=" Then
                parameter = parameter & "="
                Exit For
            Else
                parameter = parameter & aRow(Position)
            End If
        Next

        If parameter <> "Wzg=" Then
            Throw New Exception(MyLocals.MUWzgExp)
        Else
            mString.Add(parameter)
        End If


        Position = Position + 1
        parameter = ""
        For Position = Position To aRow.Length - 1
            If validPara.Contains(aRow(Position)) = False Then
                Exit For
            Else
                parameter = parameter & aRow(Position)
            End If
        Next
        parameter = mSpsUnit.parseInteger(parameter, 0, 32)

        mString.Add(parameter)

        parameter = ""
        For Position = Position To aRow.Length - 1
            If aRow(Position) <> " " Then
                Exit For
            End If
        Next

        For Position = Position To aRow.Length - 1
            If aRow(Position) = "=" Then
                parameter = parameter & "="
                Exit For
            Else
                parameter = parameter & aRow(Position)
            End If
        Next

        If parameter <> "Fern=" Then
            Throw New Exception(MyLocals.MUFernExp)
        Else
            mString.Add(parameter)
        End If


        ' Reads the letter run after "Fern=". "E" is stored as code "1" with the upper bound
        ' mIoLimit, and "M" as "2" with the bound 200; "Fern=M99" gives "2" and "99". Any other
        ' run, such as "EM", throws.
        Position = Position + 1
        parameter = ""
        For Position = Position To aRow.Length - 1
            If ansteuerZeichen.Contains(aRow(Position)) = False Then
                Exit For
            Else
                parameter = parameter & aRow(Position)
            End If
        Next

        If parameter = "E" Then
            mString.Add("1")
            maxIOs = mMainForm.mIoSettings.mIoLimit
        ElseIf parameter = "M" Then
            mString.Add("2")
            maxIOs = 200
        Else
            Throw New Exception(MyLocals.MUEMExp) '("E oder M erwartet")
        End If


        parameter = ""
        For Position = Position To aRow.Length - 1
            If validPara.Contains(aRow(Position)) = False Then
                Exit For
            Else
                parameter = parameter & aRow(Position)
            End If
        Next
        ' The number has to follow the letter directly, since the digit loop starts where the
        ' letters ended.
        parameter = mSpsUnit.parseInteger(parameter, 1, maxIOs)

        mString.Add(parameter)

        parameter = ""
        For Position = Position To aRow.Length - 1
            If aRow(Position) <> " " Then
                Exit For
            End If
        Next

        For Position = Position To aRow.Length - 1
            If aRow(Position) = "=" Then
                parameter = parameter & "="
                Exit For
            Else
                parameter = parameter & aRow(Position)
            End If
        Next

        If parameter <> "Vred=" Then
            Throw New Exception(MyLocals.MUVredExp)
        Else
            mString.Add(parameter)
        End If

        parameter = ""
        Position = Position + 1
        For Position = Position To aRow.Length - 1
            If validPara.Contains(aRow(Position)) = False Then
                Exit For
            Else
                parameter = parameter & aRow(Position)
            End If
        Next

        ' Vred runs from 1 to 100 and must be followed by "%".
        parameter = mSpsUnit.parseInteger(parameter, 1, 100)

        mString.Add(parameter)

        parameter = ""
        For Position = Position To aRow.Length - 1
            If aRow(Position) = " " Then
                Exit For
            Else
                parameter = parameter & aRow(Position)
            End If
        Next
        If parameter <> "%" Then
            Throw New Exception(MyLocals.MUooExp) '("Vred wird in Prozent erwartet")
        Else
            mString.Add(parameter)
        End If

        parameter = ""
        For Position = Position To aRow.Length - 1
            If aRow(Position) <> " " Then
                Exit For
            End If
        Next

        parameter = ""
        For Position = Position To aRow.Length - 1
            If aRow(Position) = "=" Then
                parameter = parameter & "="
                Exit For
            Else
                parameter = parameter & aRow(Position)
            End If
        Next
        If parameter <> "Nah=" Then
            Throw New Exception(MyLocals.MUNahExp) '("Nah=  erwartet")
        Else
            mString.Add(parameter)
        End If

        parameter = ""
        Position = Position + 1
        For Position = Position To aRow.Length - 1
            If ansteuerZeichen.Contains(aRow(Position)) = False Then
                Exit For
            Else
                parameter = parameter & aRow(Position)
            End If
        Next

        ' "Nah=" uses the same E/M coding and bounds as "Fern=".
        If parameter = "E" Then
            mString.Add("1")
            maxIOs = mMainForm.mIoSettings.mIoLimit
        ElseIf parameter = "M" Then
            mString.Add("2")
            maxIOs = 200
        Else
            Throw New Exception(MyLocals.MUEMExp)  '("E oder M erwartet")
        End If

        parameter = ""

        For Position = Position To aRow.Length - 1
            If validPara.Contains(aRow(Position)) = False Then
                Exit For
            Else
                parameter = parameter & aRow(Position)
            End If
        Next
        parameter = mSpsUnit.parseInteger(parameter, 1, maxIOs)
        mString.Add(parameter)

        mString.Add("MOVE_TYPE")
        mString.Add("#PATH_MOTION")

        parseLinSuchenValues = mString
    End Function

    ''' <summary>
    ''' Accepts "Label n" with "LABEL" in any case and returns "Label" and n, where n runs from 1 to
    ''' 32000. The index is found in the upper-cased copy and then used on aRow, whose positions
    ''' line up with it.
    ''' </summary>
    Public Function parseLabelValues(ByVal aRow As String) As List(Of String)
        'Label 1
        Dim validPara As String = "0123456789"
        Dim parameter As String
        Dim mString As List(Of String)
        mString = New List(Of String)
        Dim Position As Integer
        Position = aRow.ToUpper.IndexOf("LABEL")
        If Position = -1 Then
            Throw New Exception(MyLocals.MULabelExp)
        Else
            mString.Add("Label")

        End If

        ' Skips the five characters of "LABEL" and the spaces after them.
        For Position = Position + 5 To aRow.Length - 1
            If aRow(Position) <> " " Then
                Exit For
            End If
        Next
        parameter = ""
        For Position = Position To aRow.Length - 1
            If Not validPara.Contains(aRow(Position)) Then
                Exit For
            End If
            parameter = parameter & aRow(Position)
        Next

        parameter = mSpsUnit.parseInteger(parameter, 1, 32000)

        mString.Add(parameter)
        parseLabelValues = mString
    End Function

    ''' <summary>
    ''' Takes the text between the first and the last "--", trimmed, so "-- Hallo --" gives
    ''' "Comment:" and "Hallo". A row without at least one character between the markers, such as
    ''' "----", throws. "-- --" passes with an empty text, which makes updateFooter drop all
    ''' children and the footer.
    ''' </summary>
    Public Function parseCommentValues(ByVal aRow As String) As List(Of String)
        Dim startComment As Integer, endcomment As Integer
        Dim parameter As String
        Dim mString As List(Of String)
        mString = New List(Of String)
        parameter = ""
        startComment = aRow.IndexOf("--")
        endcomment = aRow.LastIndexOf("--")
        If endcomment > startComment + 2 Then
            parameter = aRow.Substring(startComment + 2, endcomment - startComment - 2).TrimEnd()
        Else
            Throw New Exception(MyLocals.MUssExp) '("Das Kommentar muss mit zwei Bindestrichen beginnen und aufhören")
        End If
        mString.Add("Comment:")
        mString.Add(parameter.Trim)

        parseCommentValues = mString
    End Function

    ''' <summary>
    ''' Only confirms the row still classifies as a Folgenstart row. The returned list is empty, and
    ''' parseMovValues ignores it.
    ''' </summary>
    Public Function parseFolgenstart(ByVal aRow As String) As ArrayList
        Dim asu As New ArrayList

        'Überprüfen auf Folgenstart-Zeile
        If getMovType(aRow) <> movTypes.Folgenstart Then
            Throw New Exception(MyLocals.MUNoTypeChange) ' Ansteuerbuchstaben geändert
        Else
            parseFolgenstart = asu
        End If

    End Function

    ''' <summary>
    ''' Returns the trimmed text after the first "VEXPERT", so "VEXPERT my fold" gives "my fold".
    ''' setMovValuesOfSrcUnit puts that text into a new expert start line.
    ''' </summary>
    Public Function parseExpertRow(ByVal aRow As String) As List(Of String)
        Dim index As Integer
        Dim parameter
        Dim mString As List(Of String)
        mString = New List(Of String)

        index = aRow.IndexOf("VEXPERT")
        If index >= 0 Then
            index += 7
            parameter = aRow.Substring(index).Trim
            mString.Add(parameter)
        Else
            Throw New Exception("'VEXPERT' erwartet")
        End If

        parseExpertRow = mString
    End Function

    ''' <summary>
    ''' Reads "GOTO Label n = condition [number]" and returns "GOTO Label", n, "=", the condition
    ''' code and its number; "GOTO Label 3 = E12" gives "3", "=", "3", "12". The label number must
    ''' be 1 to 32000.
    ''' </summary>
    Public Overridable Function parseSprungValues(ByVal aRow As String) As List(Of String)
        'GOTO 1.5, 2.=, 3.1, 6.1, 7.1
        Dim mString As List(Of String)
        mString = New List(Of String)
        Dim validPara As String = "0123456789"
        ' Holds only the letters needed to spell EIN, AUS and the single-letter conditions, in
        ' either case.
        Dim validCond As String = "aefimnstuAEFIMNSTU"
        Dim index As Integer
        Dim parameter As String
        Dim maxIOs As Integer

        index = aRow.ToUpper.IndexOf("GOTO LABEL")
        If index = -1 Then
            Throw New Exception(MyLocals.MUGoLabExp)
        Else
            mString.Add("GOTO Label")
        End If

        parameter = ""

        ' Starts after the ten characters of "GOTO LABEL".
        For index = index + 10 To aRow.Length - 1
            If Not (aRow(index) = " ") Then
                Exit For
            End If
        Next
        For index = index To aRow.Length - 1
            If Not validPara.Contains(aRow(index)) Then
                Exit For
            Else
                parameter = parameter & aRow(index)
            End If
        Next

        parameter = mSpsUnit.parseInteger(parameter, 1, 32000)
        mString.Add(parameter)


        'bis zum Gleichheitszeichen überspringen
        For index = index To aRow.Length - 1
            If aRow(index) = "=" Then
                Exit For
            End If
        Next
        ' The bound check covers rows with no "=" after the label number, where the loop ran to
        ' the end.
        If index < aRow.Length AndAlso aRow(index) = "=" Then
            mString.Add("=")

        Else
            Throw New Exception(MyLocals.MUIsExp)
        End If

        'Leerzeichen überspringen
        For index = index + 1 To aRow.Length - 1
            If aRow(index) <> " " Then
                Exit For
            End If
        Next

        ' Sprung-Bedingung
        parameter = ""
        For index = index To aRow.Length - 1
            If Not validCond.Contains(aRow(index)) Then
                Exit For
            Else
                parameter = parameter & aRow(index)
            End If
        Next
        parameter = parameter.ToUpper

        ' Maps each condition to its stored code and to the upper bound for its number: E and A
        ' use mIoLimit, M uses 200, F 999, T 30 and S 32. EIN and AUS take no number.
        Select Case parameter
            Case "EIN"
                parameter = "1"
                maxIOs = 1
            Case "AUS"
                parameter = "2"
                maxIOs = 1
            Case "E"
                parameter = "3"
                maxIOs = mMainForm.mIoSettings.mIoLimit
            Case "A"
                parameter = "4"
                maxIOs = mMainForm.mIoSettings.mIoLimit
            Case "M"
                parameter = "5"
                maxIOs = 200
            Case "F"
                parameter = "6"
                maxIOs = 999
            Case "T"
                parameter = "7"
                maxIOs = 30
            Case "S"
                parameter = "8"
                maxIOs = 32
            Case Else
                Throw New Exception(MyLocals.MUUnknownPara) '("Unbekannte Ein-/Aus-Bedingung")

        End Select
        mString.Add(parameter)

        'Leerzeichen überspringen
        parameter = ""

        For index = index To aRow.Length - 1
            If Not aRow(index) = " " Then
                Exit For
            End If
        Next

        'Sprungzahl holen
        For index = index To aRow.Length - 1
            If Not validPara.Contains(aRow(index)) Then
                Exit For
            Else
                parameter = parameter & aRow(index)
            End If
        Next

        ' EIN and AUS always store "1", whatever digits follow.
        If maxIOs = 1 Then 'bei EIN AUS muss 1 eingesetzt werden
            parameter = "1"
        End If

        If maxIOs > 0 Then
            parameter = mSpsUnit.parseInteger(parameter, 1, maxIOs)
        End If
        mString.Add(parameter)
        ' The stop position after the number is passed to mSpsUnit.unerwarteteZeichen together
        ' with the row.
        mSpsUnit.unerwarteteZeichen(index, aRow)
        parseSprungValues = mString
    End Function

    ''' <summary>
    ''' Parses the edited view row according to mMovType, merges the result into mParas and writes
    ''' the "%P" list back. mParas keeps the block's own layout, while the returned list is the
    ''' parser's output, reshaped for LIN SUCHEN by prepareLinSuchenValues. Parser exceptions reach
    ''' the caller before mParas is touched.
    ''' </summary>
    Public Overridable Function parseMovValues(ByVal aRow As String) As List(Of String)
        Dim i1 As Integer
        Dim returnString As List(Of String)
        returnString = New List(Of String)
        Select Case mMovType
            Case movTypes.Ptp
                returnString = parsePtpValues(aRow)
            Case movTypes.Lin
                returnString = parseLinCirValues(aRow)
            Case movTypes.Circ
                returnString = parseLinCirValues(aRow)
            Case movTypes.Klin
                returnString = parseKlinKcirValues(aRow)
            Case movTypes.Kcirc
                returnString = parseKlinKcirValues(aRow)
            Case movTypes.LinSuchen
                returnString = parseLinSuchenValues(aRow)
            Case movTypes.Sprung
                returnString = parseSprungValues(aRow)
            Case movTypes.Label
                returnString = parseLabelValues(aRow)
            Case movTypes.Comment
                returnString = parseCommentValues(aRow)
            Case movTypes.Folgenstart
                Call parseFolgenstart(aRow)
            Case movTypes.Expert
                returnString = parseExpertRow(aRow)
        End Select

        'Werte der SrcUnit holen
        Call getMovValuesOfSrcUnit()

        ' mParas was just re-read from the start line, so for motion kinds the entries past those
        ' the row supplies (points, flags, trigger number) are kept. Only indexes 0 to Count-3 of
        ' the parser result overwrite them, which leaves out the two marker entries. Under Option
        ' Strict Off, any non-zero And result counts as True.
        If (mMovType And mBewegungen) Then
            'bei Bewegungen werden die Werte von mSrcUnit.mParas teilweise ersetzt
            For i1 = 0 To returnString.Count - 3
                mSrcUnit.mParas(i1) = returnString(i1)
            Next
            ' LIN SUCHEN is left out because its mParas(5) holds the Wzg value. For other kinds,
            ' mHasNotVeEnabled forces the VE value to "0" before mVeFlag is derived from it, so
            ' such a block is handled as having no VE.
            If mMovType <> movTypes.LinSuchen Then
                If mSrcUnit.mSpsFlags.mHasNotVeEnabled Then
                    mSrcUnit.mParas(5) = "0"
                End If

                If mSrcUnit.mParas(5) <> "0" Then
                    mSrcUnit.mSpsFlags.mVeFlag = True
                Else
                    mSrcUnit.mSpsFlags.mVeFlag = False
                End If
            End If


            ' mSchaltpktErlaubt becomes 0 for PTP, 1 or 2 for the path kinds depending on mVeFlag,
            ' and 2 for LIN SUCHEN. handleBsParaRows later passes this value to the BS SPS units,
            ' so footer generation uses what the last parseMovValues call set.
            If mMovType = movTypes.Ptp Then
                mSrcUnit.mSpsFlags.mSchaltpktErlaubt = 0

            ElseIf mMovType = movTypes.Lin Then
                If Not mSrcUnit.mSpsFlags.mVeFlag Then
                    mSrcUnit.mSpsFlags.mSchaltpktErlaubt = 1
                Else
                    mSrcUnit.mSpsFlags.mSchaltpktErlaubt = 2
                End If
            ElseIf mMovType = movTypes.Circ Then
                If Not mSrcUnit.mSpsFlags.mVeFlag Then
                    mSrcUnit.mSpsFlags.mSchaltpktErlaubt = 1
                Else
                    mSrcUnit.mSpsFlags.mSchaltpktErlaubt = 2
                End If
            ElseIf mMovType = movTypes.Klin Then
                If Not mSrcUnit.mSpsFlags.mVeFlag Then
                    mSrcUnit.mSpsFlags.mSchaltpktErlaubt = 1
                Else
                    mSrcUnit.mSpsFlags.mSchaltpktErlaubt = 2
                End If
            ElseIf mMovType = movTypes.Kcirc Then
                If Not mSrcUnit.mSpsFlags.mVeFlag Then
                    mSrcUnit.mSpsFlags.mSchaltpktErlaubt = 1
                Else
                    mSrcUnit.mSpsFlags.mSchaltpktErlaubt = 2
                End If
            ElseIf mMovType = movTypes.LinSuchen Then
                mSrcUnit.mSpsFlags.mSchaltpktErlaubt = 2
            End If
        Else
            ' Non-motion kinds replace mParas with the parser result. For Folgenstart that is the
            ' empty list created above, so setMovValuesOfSrcUnit then leaves the line alone.
            mSrcUnit.mParas = returnString
        End If
        Call setMovValuesOfSrcUnit()
        ' Callers get the LIN SUCHEN result in the 17-slot layout of the other path motions.
        If mMovType = movTypes.LinSuchen Then
            Return Me.prepareLinSuchenValues(returnString)
        Else
            Return returnString
        End If
    End Function

    ''' <summary>
    ''' Maps the LIN SUCHEN parse result onto the LIN layout. The keyword and VB entries stay in
    ''' slots 0 to 3, VE 0 % and ACC 100 % are filled in, and the Wzg key and value move to slots 10
    ''' and 11. SPSTrig 0 [1/100s] and the path markers follow. Fern, Vred and Nah are not part of
    ''' the result.
    ''' </summary>
    Public Overridable Function prepareLinSuchenValues(ByVal LinSuchenValues As List(Of String)) As List(Of String)
        Return New List(Of String) From {
                    LinSuchenValues(0),
                    LinSuchenValues(1),
                    LinSuchenValues(2),
                    LinSuchenValues(3),
                    "VE=",
                    "0",
                    "%",
                    "ACC=",
                    "100",
                    "%",
                    LinSuchenValues(4),
                    LinSuchenValues(5),
                    "SPSTrig=",
                    "0",
                    "[1/100s]",
                    "MOVE_TYPE",
                    "#PATH_MOTION"}
    End Function

    ''' <summary>
    ''' Replaces the view text between "FOLD" and ";%", or the rest of the line when ";%" is absent,
    ''' with aRow. Replace acts on the whole line, so every occurrence of the old view text is
    ''' swapped, not only that span. Always returns True.
    ''' </summary>
    Public Function updateViewPart(ByVal aRow As String) As Boolean
        Dim curRow As String
        Dim validPara As String
        Dim spsPos As Integer
        curRow = mSrcUnit.mStartLine
        spsPos = curRow.IndexOf("FOLD") + 4
        Dim endPos As Integer

        endPos = curRow.IndexOf(";%")

        If endPos > 0 Then
            validPara = curRow.Substring(spsPos, endPos - spsPos).Trim
            mSrcUnit.mStartLine = curRow.Replace(validPara, aRow)
        Else
            validPara = curRow.Substring(spsPos).Trim
            mSrcUnit.mStartLine = curRow.Replace(validPara, aRow)
        End If
        updateViewPart = True

    End Function

    ''' <summary>
    ''' For motion kinds, keeps only the children whose start line contains "{H}" and drops all SPS
    ''' rows; mSrcUnit.mSrcUnits is replaced by a new list holding just those. Other kinds are left
    ''' unchanged.
    ''' </summary>
    Function clearSps() As Boolean
        'Alle vorhandenen SPS-Sätze löschen,
        'nur die Footer-Einträge {H} bleiben erhalten
        If (mMovType And mBewegungen) = 0 Then
            clearSps = True
            Exit Function
        End If
        Dim curSrcUnits As New List(Of SrcUnitBase)
        For Each curSrcUnit As SrcUnit In mSrcUnit.mSrcUnits
            If curSrcUnit.mStartLine.Contains("{H}") Then
                curSrcUnits.Add(curSrcUnit)
            End If
        Next
        mSrcUnit.mSrcUnits = curSrcUnits

        clearSps = True
    End Function

    ''' <summary>
    ''' Returns the first child containing "{H}", or the block itself when no child does.
    ''' </summary>
    Function getFooter() As SrcUnit
        For Each curSrcUnit As SrcUnit In mSrcUnit.mSrcUnits
            If curSrcUnit.mStartLine.Contains("{H}") Then
                getFooter = curSrcUnit
                Exit Function
            End If
        Next
        Return mSrcUnit
    End Function

    ''' <summary>
    ''' With an SPS trigger, adds "SPS_FERTIG=UES_RES&gt;0" when VE is on, a macro exists and no
    ''' repeat macro does, and "SPS_FERTIG=FALSE" otherwise. The same three-flag test drives
    ''' handleMakroParaRow, the "+10000*UES_RES" call code, handleAdvanceUesResLine and
    ''' handleContinueRow, so these lines appear together.
    ''' </summary>
    Function handleSpsFertigRow() As Boolean
        'Row1: IF mSrcUnit.mSpsFlags.mHasSpsTrig Then SpsFertigRow an Footer anhaengen
        Dim tmpSrcUnit As SrcUnit
        Dim useUesRes As Boolean
        If mSrcUnit.mSpsFlags.mHasSpsTrig Then
            useUesRes = (mSrcUnit.mSpsFlags.mVeFlag And mSrcUnit.mSpsFlags.mHasMakro And Not mSrcUnit.mSpsFlags.mHasRepeatMakro)
            tmpSrcUnit = Nothing
            If useUesRes Then
                tmpSrcUnit = New SrcUnit("         SPS_FERTIG=UES_RES>0")
            Else
                tmpSrcUnit = New SrcUnit("         SPS_FERTIG=FALSE")
            End If
            mFooter.mSrcUnits.Add(tmpSrcUnit)
        End If
        handleSpsFertigRow = True
    End Function
    ''' <summary>
    ''' For LIN SUCHEN, declares interrupt 12 on the Nah input. Code "1" in mParas(13) gives
    ''' "$IN[n]" and "2" gives "$CYCFLAG[n]", with n taken from mParas(14). The default parameters
    ''' give "INTERRUPT DECL 12 WHEN $CYCFLAG[5] DO VW (#SUCH_STOP,TRUE)". Any other code throws
    ''' MUPara12.
    ''' </summary>
    Overridable Function handleInterrupt12Row() As Boolean
        Dim tmpSrcUnit As SrcUnit
        If mMovType = movTypes.LinSuchen Then

            Dim condition As String
            condition = ""
            If mSrcUnit.mParas(13) = "1" Then
                condition = String.Format("$IN[{0}]", mSrcUnit.mParas(14))
            ElseIf mSrcUnit.mParas(13) = "2" Then
                condition = String.Format("$CYCFLAG[{0}]", mSrcUnit.mParas(14))
            Else
                Throw New Exception(MyLocals.MUPara12)
            End If
            Dim rowString As String
            rowString = "         INTERRUPT DECL 12 WHEN "
            rowString = rowString & condition & " DO VW (#SUCH_STOP,TRUE)"
            tmpSrcUnit = New SrcUnit(rowString)
            mFooter.mSrcUnits.Add(tmpSrcUnit)
        End If
    End Function
    ''' <summary>
    ''' Adds the TRIGGER line for triggered motions other than LIN SUCHEN. The call code is the
    ''' counter plus "+10000*UES_RES" with VE, a macro and no repeat macro; 10000 plus the counter
    ''' with VE alone; otherwise the counter. Example: counter 3, VE on, no macro and SPSTrig 5 give
    ''' "TRIGGER WHEN DISTANCE=1 DELAY=-50 DO SPS_TRIG(10003) PRIO=-1".
    ''' </summary>
    Overridable Function handleSpsTrigCallRow(ByVal spsCallCounter As Integer) As Boolean
        'Row2: Falls mHasSpsTrig
        Dim spsCallString As String
        Dim tmpSrcUnit As SrcUnit
        Dim TrigDelayStr As String
        'Row2 (normaler oder isolierter Trigger, Linsuchen wird gesondert behandelt)
        If mSrcUnit.mSpsFlags.mHasSpsTrig AndAlso mMovType <> movTypes.LinSuchen Then
            'Code 1: Blockzahl+10000*UES_RES
            'Code 2: Blockzahl+10000
            'Code ohne SPS-Makro: Blockzahl
            If mSrcUnit.mSpsFlags.mVeFlag And mSrcUnit.mSpsFlags.mHasMakro And Not mSrcUnit.mSpsFlags.mHasRepeatMakro Then
                spsCallString = spsCallCounter & "+10000*UES_RES"
            Else
                If mSrcUnit.mSpsFlags.mVeFlag Then
                    ' Under Option Strict Off the Integer sum is stored as its decimal text.
                    spsCallString = 10000 + spsCallCounter
                Else
                    spsCallString = spsCallCounter
                End If
            End If
            TrigDelayStr = "0"
            ' mParas(13) is the SPSTrig value. Appending "0" multiplies it by ten and the minus
            ' sign makes the delay negative, so 5 becomes "-50". A value of 0 keeps "0".
            If CDbl(mSrcUnit.mParas(13)) <> 0 Then
                TrigDelayStr = "-" & mSrcUnit.mParas(13) & "0"
            End If
            spsCallString = "         TRIGGER WHEN DISTANCE=1 DELAY=" & TrigDelayStr & " DO SPS_TRIG(" & spsCallString & ") PRIO=-1"
            tmpSrcUnit = New SrcUnit(spsCallString)
            mFooter.mSrcUnits.Add(tmpSrcUnit)
        End If
        handleSpsTrigCallRow = True
    End Function

    ''' <summary>
    ''' For LIN SUCHEN with an SPS trigger, the call is declared on SEARCH_END instead of a TRIGGER
    ''' line. handleLinSuchenRows adds the line that sets SEARCH_END.
    ''' </summary>
    Function handleLinSuchenTrigCall(ByVal spsCallCounter As Integer) As Boolean
        If mMovType = movTypes.LinSuchen And mSrcUnit.mSpsFlags.mHasSpsTrig Then
            Dim spsCallString As String
            Dim tmpSrcUnit As SrcUnit
            spsCallString = "         INTERRUPT DECL 39 WHEN SEARCH_END DO SPS_TRIG (" & spsCallCounter & ")"
            tmpSrcUnit = New SrcUnit(spsCallString)

            mFooter.mSrcUnits.Add(tmpSrcUnit)
        End If
    End Function

    ''' <summary>
    ''' Emits the LIN SUCHEN setup after the motion statement: "Z_PUNKT=P&lt;point&gt;", then the
    ''' search call built from mParas(14), mParas(8), mParas(10), the E/M combination and the
    ''' trigger flag. With the default parameters (Fern=M99, Vred=10%, Nah=M5) and no trigger, this
    ''' gives "VW (#SUCH_START,TRUE,5,99,10,4,FALSE)".
    ''' </summary>
    Overridable Function handleLinSuchenRows(ByVal point As Integer) As Boolean
        Dim tmpSrcUnit As SrcUnit
        Dim spsCallString As String
        Dim mdValue As String
        'Z-Punkt und VW(#SUCH_START..)
        spsCallString = "         Z_PUNKT=P" & point
        tmpSrcUnit = New SrcUnit(spsCallString)
        mFooter.mSrcUnits.Add(tmpSrcUnit)

        spsCallString = "         VW (#SUCH_START,TRUE," & mSrcUnit.mParas(14) & ","

        spsCallString = spsCallString & mSrcUnit.mParas(8) & "," & mSrcUnit.mParas(10)

        mdValue = ""
        ' The Fern code mParas(7) and the Nah code mParas(13) select 1 for E/E, 2 for M/E, 3 for
        ' E/M and 4 for M/M. Other codes leave the value empty.
        If mSrcUnit.mParas(7) = "1" And mSrcUnit.mParas(13) = "1" Then
            mdValue = "1"
        ElseIf mSrcUnit.mParas(7) = "2" And mSrcUnit.mParas(13) = "1" Then
            mdValue = "2"
        ElseIf mSrcUnit.mParas(7) = "1" And mSrcUnit.mParas(13) = "2" Then
            mdValue = "3"
        ElseIf mSrcUnit.mParas(7) = "2" And mSrcUnit.mParas(13) = "2" Then
            mdValue = "4"
        End If
        spsCallString = spsCallString & "," & mdValue & ","
        If mSrcUnit.mSpsFlags.mHasSpsTrig Then
            spsCallString = spsCallString & "TRUE)"
        Else
            spsCallString = spsCallString & "FALSE)"
        End If
        tmpSrcUnit = New SrcUnit(spsCallString)
        mFooter.mSrcUnits.Add(tmpSrcUnit)
        If mSrcUnit.mSpsFlags.mHasSpsTrig Then
            tmpSrcUnit = New SrcUnit("         SEARCH_END = TRUE")
            mFooter.mSrcUnits.Add(tmpSrcUnit)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Emits "$ADVANCE=UES_RES" under the same VE, macro and no-repeat condition as
    ''' handleSpsFertigRow.
    ''' </summary>
    Function handleAdvanceUesResLine() As Boolean
        Dim tmpSrcUnit As SrcUnit
        Dim advanceString As String
        If mSrcUnit.mSpsFlags.mVeFlag And mSrcUnit.mSpsFlags.mHasMakro And Not mSrcUnit.mSpsFlags.mHasRepeatMakro Then
            advanceString = "         $ADVANCE=UES_RES"
            tmpSrcUnit = New SrcUnit(advanceString)
            mFooter.mSrcUnits.Add(tmpSrcUnit)
        End If
        handleAdvanceUesResLine = True
    End Function

    ''' <summary>
    ''' Emits "CONTINUE" under the same VE, macro and no-repeat condition.
    ''' </summary>
    Function handleContinueRow() As Boolean
        Dim tmpSrcUnit As SrcUnit
        Dim continueString As String
        If mSrcUnit.mSpsFlags.mVeFlag And mSrcUnit.mSpsFlags.mHasMakro And Not mSrcUnit.mSpsFlags.mHasRepeatMakro Then
            continueString = "         CONTINUE"
            tmpSrcUnit = New SrcUnit(continueString)
            mFooter.mSrcUnits.Add(tmpSrcUnit)
        End If
        handleContinueRow = True

    End Function


    ''' <summary>
    ''' Adds a wait line when mHasOnl, mHasSpsTrig, mHasU or mHasIbgn is set and the block also
    ''' lacks VE, is LIN SUCHEN, or has a macro or repeat macro. It waits for SPS_FERTIG when a
    ''' trigger exists, and for TRUE otherwise.
    ''' </summary>
    Function handleWaitSpsFertigRow() As Boolean
        With mSrcUnit.mSpsFlags
            If (Not .mVeFlag Or (mMovType = movTypes.LinSuchen) Or _
                .mHasMakro Or _
                .mHasRepeatMakro) AndAlso _
               (.mHasOnl Or _
                .mHasSpsTrig Or _
                .mHasU Or _
                .mHasIbgn) Then

                Dim tmpSrcUnit As SrcUnit = Nothing

                If .mHasSpsTrig Then
                    tmpSrcUnit = New SrcUnit("         WAIT FOR SPS_FERTIG")
                Else
                    tmpSrcUnit = New SrcUnit("         WAIT FOR TRUE")

                End If
                mFooter.mSrcUnits.Add(tmpSrcUnit)
            End If
        End With
        handleWaitSpsFertigRow = True
    End Function
    ''' <summary>
    ''' For each child of SPS type 36, a temporary SpsUnit reads the row with handleServozangeSps
    ''' and creates a parameter row for aPoint, which is appended to the footer.
    ''' </summary>
    Function handleServozangeParaRow(ByVal aPoint As Integer) As Boolean
        Dim tempSpsUnit As SpsUnit

        If mSrcUnit.mSpsFlags.mHasServozange Then
            For Each curSrcUnit As SrcUnit In mSrcUnit.mSrcUnits
                If mSpsUnit.getSpsType(curSrcUnit.mStartLine) = 36 Then
                    tempSpsUnit = New SpsUnit(curSrcUnit, mMainForm, mArchivType)
                    tempSpsUnit.handleServozangeSps()
                    Dim parsrc As SrcUnit = tempSpsUnit.createServozangeParaRow(aPoint)
                    mFooter.mSrcUnits.Add(parsrc)
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' For each child of SPS type 24, a temporary SpsUnit reads the row and appends the list of
    ''' parameter lines it creates.
    ''' </summary>
    Function handleFbOnlParaRow() As Boolean
        Dim tempSpsUnit As SpsUnit
        Dim paraLines As List(Of SrcUnitBase)

        If mSrcUnit.mSpsFlags.mHasFbOnl Then
            For Each curSrcUnit As SrcUnit In mSrcUnit.mSrcUnits
                If mSpsUnit.getSpsType(curSrcUnit.mStartLine) = 24 Then
                    tempSpsUnit = New SpsUnit(curSrcUnit, mMainForm, mArchivType)
                    tempSpsUnit.handleFbOnlSps()
                    paraLines = tempSpsUnit.createFbOnlParaLines()
                    mFooter.mSrcUnits.AddRange(paraLines)
                End If
            Next
        End If
        handleFbOnlParaRow = True
    End Function

    ''' <summary>
    ''' Builds one "UES_RES=" line that joins, with " * ", a SELECT(#MAKRO,n,TRUE) term for each
    ''' distinct macro number mSpsParas(1) among the type 13 children. Macros 3, 5 and 3 again give
    ''' "UES_RES=SELECT(#MAKRO,3,TRUE) * SELECT(#MAKRO,5,TRUE)". Used for Globals.ArchivTypes.VKRC3.
    ''' </summary>
    Function createMakroParaRow3() As Boolean
        Dim SpsMakroOut As Boolean = True
        Dim paraString As String = "         UES_RES="
        Dim spsTempArray As New ArrayList
        Dim tempFooterSrcUnit As SrcUnit

        'Makro-Eigenschaften in SpsUnit aufzählen
        For Each curSpsSrcUnit As SrcUnit In mSrcUnit.mSrcUnits
            Dim spsMakroExists As Boolean
            Dim makroSpsUnit As SpsUnit
            If mSpsUnit.getSpsType(curSpsSrcUnit.mStartLine) = 13 Then
                spsMakroExists = False
                makroSpsUnit = New SpsUnit(curSpsSrcUnit, mMainForm, mArchivType)
                makroSpsUnit.handleMakroSps()
                ' A macro number already in spsTempArray is skipped, so each number appears once.
                For Each curArrayEntry As String In spsTempArray
                    If curArrayEntry = makroSpsUnit.mSpsParas(1) Then
                        spsMakroExists = True
                    End If
                Next
                If (spsMakroExists = False) Then
                    spsTempArray.Add(makroSpsUnit.mSpsParas(1))
                    ' SpsMakroOut is True only before the first term, so " * " goes between terms
                    ' and never in front.
                    If Not SpsMakroOut Then
                        paraString = paraString & " * "
                    End If
                    paraString = paraString & "SELECT(#MAKRO," & makroSpsUnit.mSpsParas(1) & ",TRUE)"
                    SpsMakroOut = False
                End If
            End If
        Next
        tempFooterSrcUnit = New SrcUnit(paraString)
        mFooter.mSrcUnits.Add(tempFooterSrcUnit)

    End Function

    ''' <summary>
    ''' Same as createMakroParaRow3, except that each term reads SELECT(#MAKRO,n,TRUE,,,,,TRUE).
    ''' </summary>
    Function createMakroParaRow() As Boolean
        Dim SpsMakroOut As Boolean = True
        Dim paraString As String = "         UES_RES="
        Dim spsTempArray As New ArrayList
        Dim tempFooterSrcUnit As SrcUnit

        'Makro-Eigenschaften in SpsUnit aufzählen
        For Each curSpsSrcUnit As SrcUnit In mSrcUnit.mSrcUnits
            Dim spsMakroExists As Boolean
            Dim makroSpsUnit As SpsUnit
            If mSpsUnit.getSpsType(curSpsSrcUnit.mStartLine) = 13 Then
                spsMakroExists = False
                makroSpsUnit = New SpsUnit(curSpsSrcUnit, mMainForm, mArchivType)
                makroSpsUnit.handleMakroSps()
                For Each curArrayEntry As String In spsTempArray
                    If curArrayEntry = makroSpsUnit.mSpsParas(1) Then
                        spsMakroExists = True
                    End If
                Next
                If (spsMakroExists = False) Then
                    spsTempArray.Add(makroSpsUnit.mSpsParas(1))
                    If Not SpsMakroOut Then
                        paraString = paraString & " * "
                    End If
                    paraString = paraString & "SELECT(#MAKRO," & makroSpsUnit.mSpsParas(1) & ",TRUE,,,,,TRUE)"
                    SpsMakroOut = False
                End If
            End If
        Next
        tempFooterSrcUnit = New SrcUnit(paraString)
        mFooter.mSrcUnits.Add(tempFooterSrcUnit)

    End Function


    ''' <summary>
    ''' Adds the UES_RES line only with a macro, VE and no repeat macro. The VKRC3 archive type gets
    ''' the shorter SELECT form.
    ''' </summary>
    Function handleMakroParaRow() As Boolean

        If mSrcUnit.mSpsFlags.mHasMakro And mSrcUnit.mSpsFlags.mVeFlag And Not mSrcUnit.mSpsFlags.mHasRepeatMakro Then
            If mArchivType = Globals.ArchivTypes.VKRC3 Then
                createMakroParaRow3()
            Else
                createMakroParaRow()
            End If
        End If
        handleMakroParaRow = True
    End Function
    ''' <summary>
    ''' Children of SPS type 1 produce one parameter row each, and type 2 children a list of rows.
    ''' Both are given mSchaltpktErlaubt as last set by parseMovValues.
    ''' </summary>
    Overridable Function handleBsParaRows() As Boolean

        Dim tempSpsUnit As SpsUnit
        Dim curParaUnit As SrcUnit
        Dim curAnaParaUnits As List(Of SrcUnitBase)

        If mSrcUnit.mSpsFlags.mHasBs Then
            For Each curSrcUnit As SrcUnit In mSrcUnit.mSrcUnits
                Select Case mSpsUnit.getSpsType(curSrcUnit.mStartLine)
                    Case 1
                        tempSpsUnit = New SpsUnit(curSrcUnit, mMainForm, mArchivType)
                        tempSpsUnit.handleBsSps(mSrcUnit.mSpsFlags.mSchaltpktErlaubt) 'Startup an Spsunit
                        curParaUnit = tempSpsUnit.createBsParaRow()        'BS-Schaltpunkt-Satz an mfooter anhaengen
                        mFooter.mSrcUnits.Add(curParaUnit)

                    Case 2
                        tempSpsUnit = New SpsUnit(curSrcUnit, mMainForm, mArchivType)
                        tempSpsUnit.handleBsAnaSps(mSrcUnit.mSpsFlags.mSchaltpktErlaubt) 'Startup an Spsunit
                        curAnaParaUnits = tempSpsUnit.createBsAnaParaRows()                  'BSAna-Schaltpunkt-Sätze an mfooter anhaengen
                        mFooter.mSrcUnits.AddRange(curAnaParaUnits)
                End Select
            Next
        End If
        Return True
    End Function

    ''' <summary>
    ''' Children of type 29, read through handleAnaVpropDelaySps, each add their parameter rows.
    ''' </summary>
    Function handleAnaVpropDelayRows() As Boolean

        Dim tempSpsUnit As SpsUnit
        Dim curAnaParaUnits As List(Of SrcUnitBase)

        If mSrcUnit.mSpsFlags.mHasAnaDelay Then
            For Each curSrcUnit As SrcUnit In mSrcUnit.mSrcUnits
                If mSpsUnit.getSpsType(curSrcUnit.mStartLine) = 29 Then
                    tempSpsUnit = New SpsUnit(curSrcUnit, mMainForm, mArchivType)
                    tempSpsUnit.handleAnaVpropDelaySps() 'Startup an Spsunit
                    curAnaParaUnits = tempSpsUnit.createAnaVpropDelayParaRows()
                    mFooter.mSrcUnits.AddRange(curAnaParaUnits)
                End If
            Next
        End If

    End Function

    ''' <summary>
    ''' Children of type 32 each add the single row that createPendelnRows returns.
    ''' </summary>
    Function handlePendelnParaRows() As Boolean

        Dim tempSpsUnit As SpsUnit
        Dim curParaSrcUnit As SrcUnit

        If mSrcUnit.mSpsFlags.mHasPendeln Then
            For Each curSrcUnit As SrcUnit In mSrcUnit.mSrcUnits
                If mSpsUnit.getSpsType(curSrcUnit.mStartLine) = 32 Then
                    tempSpsUnit = New SpsUnit(curSrcUnit, mMainForm, mArchivType)
                    tempSpsUnit.handlePendelnSps()
                    curParaSrcUnit = tempSpsUnit.createPendelnRows
                    mFooter.mSrcUnits.Add(curParaSrcUnit)
                End If
            Next
        End If
        Return True
    End Function

    ''' <summary>
    ''' For every child with a non-empty mUserParaRow, a UserSpsUnit of userType turns that row into
    ''' lines. updateFooter places these before the motion statement.
    ''' </summary>
    Overridable Function handleUsrAdvRows(ByVal aUserIniFile As UserIniFile) As Boolean
        Dim curParaUnit As UserSpsUnit
        Dim userParaList As List(Of SrcUnitBase)

        If mSrcUnit.mSpsFlags.mHasUsr Then
            For Each curSrcUnit As SrcUnit In mSrcUnit.mSrcUnits
                If curSrcUnit.mUserParaRow <> "" Then


                    curParaUnit = New UserSpsUnit(curSrcUnit, mMainForm, mArchivType, SpsUnit.SpsTypes.userType)

                    userParaList = curParaUnit.getUserAdvLines(curSrcUnit.mUserParaRow)

                    mFooter.mSrcUnits.AddRange(userParaList)
                End If
            Next
        End If

        Return True
    End Function

    ''' <summary>
    ''' Same loop as handleUsrAdvRows, but it uses getUserMainLines, and updateFooter calls it after
    ''' the motion statement.
    ''' </summary>
    Overridable Function handleUsrMainRows(ByVal aUserIniFile As UserIniFile) As Boolean
        Dim curParaUnit As UserSpsUnit
        Dim userParaList As List(Of SrcUnitBase)

        If mSrcUnit.mSpsFlags.mHasUsr Then
            For Each curSrcUnit As SrcUnit In mSrcUnit.mSrcUnits
                If curSrcUnit.mUserParaRow <> "" Then
                    curParaUnit = New UserSpsUnit(curSrcUnit, mMainForm, mArchivType, SpsUnit.SpsTypes.userType)
                    userParaList = curParaUnit.getUserMainLines(curSrcUnit.mUserParaRow)
                    mFooter.mSrcUnits.AddRange(userParaList)
                End If
            Next
        End If
        Return True

    End Function

    ''' <summary>
    ''' Children of type 25 each add the lines from createWarteOnlParaLines.
    ''' </summary>
    Function handleWarteOnlRows() As Boolean
        Dim tempSpsUnit As SpsUnit
        Dim warteOnlList As List(Of SrcUnitBase)

        If mSrcUnit.mSpsFlags.mHasWarteOnl Then
            For Each curSrcUnit As SrcUnit In mSrcUnit.mSrcUnits
                If mSpsUnit.getSpsType(curSrcUnit.mStartLine) = 25 Then
                    tempSpsUnit = New SpsUnit(curSrcUnit, mMainForm, mArchivType)
                    tempSpsUnit.handleWarteOnlSps()
                    warteOnlList = tempSpsUnit.createWarteOnlParaLines()
                    mFooter.mSrcUnits.AddRange(warteOnlList)
                End If
            Next
        End If
        Return True

    End Function

    'Row1: wenn mSrcUnit.mSpsFlags.mHasVerriegelungEin
    Function handleVerriegelungEinRows() As Boolean
        ' Children of type 27 each add one row from createVerriegelungEinParaRow.
        Dim tempSpsUnit As SpsUnit
        Dim curParaSrcUnit As SrcUnit

        If mSrcUnit.mSpsFlags.mHasVerriegelungEin Then
            For Each curSrcUnit As SrcUnit In mSrcUnit.mSrcUnits
                If mSpsUnit.getSpsType(curSrcUnit.mStartLine) = 27 Then  ' = Ein
                    tempSpsUnit = New SpsUnit(curSrcUnit, mMainForm, mArchivType)
                    tempSpsUnit.handleVerriegelungSps()
                    curParaSrcUnit = tempSpsUnit.createVerriegelungEinParaRow
                    mFooter.mSrcUnits.Add(curParaSrcUnit)
                End If
            Next
        End If
        Return True
    End Function
    ''' <summary>
    ''' Type 8 children add a line through handleUpSps and createUpParaLine, and type 7 children
    ''' through the repeat variants.
    ''' </summary>
    Function handleUpRows() As Boolean
        Dim tempSpsUnit As SpsUnit
        Dim curParaSrcUnit As SrcUnit
        Dim repeatParaSrcUnit As SrcUnit

        If mSrcUnit.mSpsFlags.mHasU Then
            For Each curSrcUnit As SrcUnit In mSrcUnit.mSrcUnits
                Select Case mSpsUnit.getSpsType(curSrcUnit.mStartLine)
                    Case 8
                        tempSpsUnit = New SpsUnit(curSrcUnit, mMainForm, mArchivType)
                        tempSpsUnit.handleUpSps()
                        curParaSrcUnit = tempSpsUnit.createUpParaLine()
                        mFooter.mSrcUnits.Add(curParaSrcUnit)
                    Case 7
                        tempSpsUnit = New SpsUnit(curSrcUnit, mMainForm, mArchivType)
                        tempSpsUnit.handleRepeatUpSps()
                        repeatParaSrcUnit = tempSpsUnit.createRepeatUpParaLine()
                        mFooter.mSrcUnits.Add(repeatParaSrcUnit)
                End Select
            Next
        End If
        Return True
    End Function

    'Row1: If mSrcUnit.mSpsFlags.mHasIbgn
    Function handleIbgnRows(ByVal point As String) As Boolean
        ' Children of type 40 add lines created for the given point. When mHasU is also set, the
        ' method throws before any line is added.
        Dim tempSpsUnit As SpsUnit
        Dim IBGNList As List(Of SrcUnitBase)

        If mSrcUnit.mSpsFlags.mHasIbgn Then
            If mSrcUnit.mSpsFlags.mHasU Then
                Throw New Exception(MyLocals.MUIbgnUp) '("IndiBusGen und Up können nicht zusammen auftreten")
            End If
            For Each curSrcUnit As SrcUnit In mSrcUnit.mSrcUnits
                If mSpsUnit.getSpsType(curSrcUnit.mStartLine) = 40 Then
                    tempSpsUnit = New SpsUnit(curSrcUnit, mMainForm, mArchivType)
                    tempSpsUnit.handleIbgnSps()
                    IBGNList = tempSpsUnit.createIbgnParaLines(point)

                    mFooter.mSrcUnits.AddRange(IBGNList)
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Collects the trigger rows of the children. The shared mSpsUnit is pointed at each child in
    ''' turn and classified by getSpsType of getBackParaBlock. Type 32 rows go first, and all others
    ''' follow in child order; types 10 and 15 first regenerate their mTrigRows with spsCallCounter.
    ''' Afterwards mSpsUnit still refers to the last child.
    ''' </summary>
    Function getSpsTrigRows(ByVal spsCallCounter As Integer) As List(Of SrcUnitBase)
        Dim movUnitSrcUnitList As New List(Of SrcUnitBase)
        Dim spsUnitSrcUnitList As New List(Of SrcUnitBase)

        For Each curSrcUnit As SrcUnit In mSrcUnit.mSrcUnits
            mSpsUnit.mSrcUnit = curSrcUnit
            Select Case mSpsUnit.getSpsType(mSpsUnit.getBackParaBlock)
                Case 32
                    movUnitSrcUnitList.AddRange(curSrcUnit.mTrigRows)
                Case 10
                    mSpsUnit.handleGotoSps()
                    mSpsUnit.createGotoTrigRows(spsCallCounter)
                    spsUnitSrcUnitList.AddRange(curSrcUnit.mTrigRows)
                Case 15
                    mSpsUnit.handleLabelSps()
                    mSpsUnit.createLabelTrigRows(spsCallCounter)
                    spsUnitSrcUnitList.AddRange(curSrcUnit.mTrigRows)
                Case Else
                    spsUnitSrcUnitList.AddRange(curSrcUnit.mTrigRows)
            End Select
        Next

        movUnitSrcUnitList.AddRange(spsUnitSrcUnitList)
        getSpsTrigRows = movUnitSrcUnitList
    End Function

    ''' <summary>
    ''' Concatenates the mTrigRows2 lists of the children in child order.
    ''' </summary>
    Function getSpsTrigRows2() As List(Of SrcUnitBase)
        Dim returnList As New List(Of SrcUnitBase)
        For Each curSrcUnit As SrcUnit In mSrcUnit.mSrcUnits
            returnList.AddRange(curSrcUnit.mTrigRows2)
        Next
        Return returnList
    End Function

    ''' <summary>
    ''' Writes the jump code: CONTINUE, "IF &lt;condition&gt; THEN", CONTINUE, "GOTO Label&lt;n&gt;"
    ''' and ENDIF. This is the same shape as the footer of getDefaultSprungSrcUnit.
    ''' </summary>
    Overridable Sub updateSprungFooter()
        Dim tmpSrcUnit As SrcUnit
        Dim footerString As String

        tmpSrcUnit = New SrcUnit("         CONTINUE")
        mFooter.mSrcUnits.Add(tmpSrcUnit)

        footerString = "         IF "
        ' mParas(3) holds the code 1 to 8 from parseSprungValues, and Option Strict Off converts
        ' the text for the subtraction. Code "3" therefore picks LogicVariable(2), which is
        ' formatted with the number in mParas(4).
        footerString = footerString & String.Format(mSpsUnit.LogicVariable(mSrcUnit.mParas(3) - 1), mSrcUnit.mParas(4))
        footerString = footerString & " THEN"
        tmpSrcUnit = New SrcUnit(footerString)
        mFooter.mSrcUnits.Add(tmpSrcUnit)
        tmpSrcUnit = New SrcUnit("            CONTINUE")
        mFooter.mSrcUnits.Add(tmpSrcUnit)
        footerString = "            GOTO Label" & mSrcUnit.mParas(1)
        tmpSrcUnit = New SrcUnit(footerString)
        mFooter.mSrcUnits.Add(tmpSrcUnit)
        tmpSrcUnit = New SrcUnit("         ENDIF")
        mFooter.mSrcUnits.Add(tmpSrcUnit)
    End Sub

    ''' <summary>
    ''' Regenerates the footer of jump, label and comment blocks and then the view text. Folgenstart
    ''' and Expert blocks, and an empty mParas, return True without changes. Other kinds throw.
    ''' </summary>
    Function updateFooter() As Boolean

        'Verzweigung auf Sprungbehandlung,
        'oder Kommentarbehandlung,
        'oder Labelbehandlung
        If mMovType = movTypes.Folgenstart Or mMovType = movTypes.Expert Then
            updateFooter = True
            Exit Function
        ElseIf mSrcUnit.mParas.Count = 0 Then      ' Anfangs ist "mSrcUnit.mParas.Count" gleich Null -> ohne Fehlermdg  "True" zurückgeben
            updateFooter = True
            Exit Function
        End If

        ' The TypeOf test is False when mFooter is Nothing, so clearing is skipped for a block
        ' whose footer was dropped.
        If TypeOf mFooter Is SrcUnit Then
            mFooter.mSrcUnits.Clear()
        End If

        If mMovType = movTypes.Sprung Then 'Sprung
            updateSprungFooter()
        ElseIf mMovType = movTypes.Label Then  'Label
            Dim footerString As String
            ' Produces "Label<n>:", such as "Label1:", the target named by the GOTO line of
            ' updateSprungFooter.
            footerString = "         Label"
            footerString = footerString & mSrcUnit.mParas(1) & ":"
            Dim tmpSrcUnit As SrcUnit
            tmpSrcUnit = New SrcUnit(footerString)
            mFooter.mSrcUnits.Add(tmpSrcUnit)
        ElseIf mMovType = movTypes.Comment Then 'Kommentare
            ' Comment footers are written for archive types from 65 up and for VKRC34. Other types
            ' below 65 get no footer, and all their children are removed.
            If mArchivType < 65 Then
                If mArchivType = Globals.ArchivTypes.VKRC34 Then
                    Dim footerString As String
                    footerString = ""
                    If Not mSrcUnit.mParas(1) = "" Then
                        Dim tmpSrcUnit As SrcUnit
                        'Footer einfügen, falls noch nicht vorhanden
                        If mFooter Is Nothing Then
                            tmpSrcUnit = New SrcUnit("      ;FOLD {H}")
                            tmpSrcUnit.mEndLine = "      ;ENDFOLD"
                            mSrcUnit.mSrcUnits.Add(tmpSrcUnit)
                            mFooter = tmpSrcUnit
                        End If
                        footerString = "         M_COMMENT("""
                        footerString = footerString & mSrcUnit.mParas(1) & """)"
                        'footer mit SrcUnit einfügen
                        tmpSrcUnit = New SrcUnit(footerString)
                        mFooter.mSrcUnits.Add(tmpSrcUnit)

                    Else
                        ' An empty comment text removes all children and the footer.
                        mSrcUnit.mSrcUnits.Clear()
                        mFooter = Nothing
                    End If
                Else
                    'kein Comment Footer
                    mSrcUnit.mSrcUnits.Clear()
                    mFooter = Nothing
                End If
            Else
                Dim footerString As String
                footerString = ""
                If Not mSrcUnit.mParas(1) = "" Then
                    Dim tmpSrcUnit As SrcUnit
                    'Footer einfügen, falls noch nicht vorhanden
                    If mFooter Is Nothing Then
                        tmpSrcUnit = New SrcUnit("      ;FOLD {H}")
                        tmpSrcUnit.mEndLine = "      ;ENDFOLD"
                        mSrcUnit.mSrcUnits.Add(tmpSrcUnit)
                        mFooter = tmpSrcUnit
                    End If
                    footerString = "         M_COMMENT("""
                    footerString = footerString & mSrcUnit.mParas(1) & """)"
                    'footer mit SrcUnit einfügen
                    tmpSrcUnit = New SrcUnit(footerString)
                    mFooter.mSrcUnits.Add(tmpSrcUnit)

                Else
                    mSrcUnit.mSrcUnits.Clear()
                    mFooter = Nothing
                End If
            End If

        Else
            Throw New Exception("Unused Move-Type at updateFooter")
        End If
        ' The view text is refreshed after the footer, from the current mParas.
        createViewPart()
        updateFooter = True
    End Function

    ''' <summary>
    ''' Regenerates the code of a motion block. ptCounter holds the next free point number and is
    ''' advanced by the points this move uses. spsCallCounter holds the last trigger call number and
    ''' is raised when this move has a trigger, so callers carry both from one move to the next in
    ''' program order. Returns False without changes when mParas is empty.
    ''' </summary>
    Overridable Function updateFooter(ByRef ptCounter As Integer, _
                                      ByRef spsCallCounter As Integer, _
                                      ByVal userIniFile As UserIniFile) As Boolean
        Dim curMovPoints As String
        Dim actingMovPoint1 As Integer
        Dim actingMovPoint2 As Integer
        Dim tempSrcUnit As SrcUnit
        Dim actFlagString As String

        If mSrcUnit.mParas.Count = 0 Then
            updateFooter = False
            Exit Function
        End If
        ' Renumbers the child SPS rows and stores the trigger call number in mParas before
        ' anything is generated.
        Call spsAndCallRenum(spsCallCounter)

        actingMovPoint1 = ptCounter
        curMovPoints = "P" & ptCounter
        ' Any start line containing "CIR", KCIR included, uses two points: with ptCounter 4 this
        ' writes "P4,P5" and leaves ptCounter at 6.
        If mSrcUnit.mStartLine.Contains("CIR") Then  'Kreis-Bewegung mit Hilfs- und Zielpunkt
            actingMovPoint2 = ptCounter + 1
            curMovPoints = curMovPoints & ",P" & actingMovPoint2
            ptCounter += 2
        ElseIf mSrcUnit.mStartLine.Contains("LIN SUCHEN") Then
            ' LIN SUCHEN moves from "$POS_ACT" but still consumes one point number, which
            ' handleLinSuchenRows writes as Z_PUNKT.
            curMovPoints = "$POS_ACT"
            actingMovPoint2 = ptCounter
            ptCounter += 1
        Else
            actingMovPoint2 = ptCounter
            curMovPoints = "P" & ptCounter
            ptCounter += 1
        End If
        ' mParas(5) is compared as a number under Option Strict Off. When it is non-zero and there
        ' is no repeat macro, a suffix is appended: " C_PTP" for PTP (" C_PTP C_VEL" from archive
        ' type 128), " C_DIS" for KLIN and KCIR, " C_VEL" for LIN and CIR, and nothing for LIN
        ' SUCHEN.
        If Not (mSrcUnit.mParas(5) = 0) And Not mSrcUnit.mSpsFlags.mHasRepeatMakro Then
            If mMovType = movTypes.Ptp Then
                If mArchivType >= 128 Then
                    curMovPoints = curMovPoints & " C_PTP C_VEL"
                Else
                    curMovPoints = curMovPoints & " C_PTP"
                End If
            ElseIf mMovType = movTypes.Klin Or mMovType = movTypes.Kcirc Then
                curMovPoints = curMovPoints & " C_DIS"
            ElseIf mMovType <> movTypes.LinSuchen Then
                curMovPoints = curMovPoints & " C_VEL"
            End If
        End If

        ' The footer is rebuilt from scratch each time. Lines are added in the order below, so
        ' everything added before the motion statement precedes it in the block.
        mFooter.mSrcUnits.Clear()

        ' Only the block that uses point 0 gets the initialisation lines of getFirstFooterLines in
        ' front. The Integer is compared with "0" through Option Strict Off.
        If actingMovPoint1 = "0" Then
            Dim tempList As List(Of SrcUnitBase) = getFirstFooterLines()
            mFooter.mSrcUnits.AddRange(tempList)
        End If
        tempSrcUnit = New SrcUnit("         VW_MPARA_ACT=P" & actingMovPoint1 & "_D")
        mFooter.mSrcUnits.Add(tempSrcUnit)
        ' Archive types above 32 also set Act_P1 and Act_P2; for a one-point move both name the
        ' same point.
        If mArchivType > 32 Then
            tempSrcUnit = New SrcUnit("         Act_P1 = P" & actingMovPoint1)
            mFooter.mSrcUnits.Add(tempSrcUnit)
            tempSrcUnit = New SrcUnit("         Act_P2 = P" & actingMovPoint2)
            mFooter.mSrcUnits.Add(tempSrcUnit)
        End If
        tempSrcUnit = New SrcUnit("         VW(#MPARA,TRUE)")
        mFooter.mSrcUnits.Add(tempSrcUnit)
        ' These lines come before the motion statement.
        handleMakroParaRow()
        handleSpsFertigRow()
        handleSpsTrigCallRow(spsCallCounter)
        handleFbOnlParaRow()
        handleBsParaRows()
        handleUsrAdvRows(userIniFile)
        handleInterrupt12Row()
        handleLinSuchenTrigCall(spsCallCounter)
        Dim movString As String
        movString = ""
        ' KPTP is emitted as PTP, KLIN and LIN SUCHEN as LIN, and CIR and KCIR as CIRC. Other
        ' kinds throw.
        If mMovType = MovUnit.movTypes.Ptp Then
            movString = "         PTP "
        ElseIf mMovType = MovUnit.movTypes.Kptp Then
            movString = "         PTP "
        ElseIf mMovType = MovUnit.movTypes.Lin Then
            movString = "         LIN "
        ElseIf mMovType = MovUnit.movTypes.Circ Then
            movString = "         CIRC "
        ElseIf mMovType = MovUnit.movTypes.Klin Then
            movString = "         LIN "
        ElseIf mMovType = MovUnit.movTypes.Kcirc Then
            movString = "         CIRC "
        ElseIf mMovType = MovUnit.movTypes.LinSuchen Then
            movString = "         LIN "
        Else
            Throw New Exception("Pointlist in {H} - for Movetype not handled")
        End If
        tempSrcUnit = New SrcUnit(movString & curMovPoints)
        mFooter.mSrcUnits.Add(tempSrcUnit)
        ' The LIN SUCHEN setup lines follow the motion statement and use the first point number.
        If mMovType = movTypes.LinSuchen Then
            handleLinSuchenRows(actingMovPoint1)
        End If
        handleAdvanceUesResLine()
        ' Archive types above 256 set $ADVANCE to DEF_ADVANCE, and types 33 to 256 set it to 1.
        ' Lower types get no line.
        If mArchivType > 32 Then
            If mArchivType > 256 Then
                tempSrcUnit = New SrcUnit("        $ADVANCE=DEF_ADVANCE")
            Else
                tempSrcUnit = New SrcUnit("         $ADVANCE=1")
            End If
            mFooter.mSrcUnits.Add(tempSrcUnit)

        End If
        ' These lines come after the motion statement.
        handlePendelnParaRows()
        handleContinueRow()
        handleWaitSpsFertigRow()
        handleUsrMainRows(userIniFile)
        handleWarteOnlRows()
        handleVerriegelungEinRows()
        handleAnaVpropDelayRows()
        handleUpRows()              'Row3,UP
        handleIbgnRows(actingMovPoint1)

        ' Flag letters are collected in the fixed order F, P, U, I, so mHasF with mHasU gives
        ' "FU".
        actFlagString = ""
        If mSrcUnit.mSpsFlags.mHasF Then actFlagString = actFlagString & "F"
        If mSrcUnit.mSpsFlags.mHasP Then actFlagString = actFlagString & "P"
        If mSrcUnit.mSpsFlags.mHasU Then actFlagString = actFlagString & "U"
        If mSrcUnit.mSpsFlags.mHasIbgn Then actFlagString = actFlagString & "I"
        Dim uflIndex As Integer
        ' The flags go to mParas(15), with the point numbers after them, all two slots later from
        ' archive type 128 up. LIN SUCHEN is one slot later again, with " " in the first slot.
        ' These are the slots getPoints reads. A CIR at point 4 with flags "FU" below type 128
        ' stores "FU", "4", "5" in mParas(15) to (17). A one-point move stores "-1" as its second
        ' point.
        uflIndex = 15
        If mArchivType >= 128 Then
            uflIndex = 17
        End If
        If mMovType = movTypes.LinSuchen Then
            mSrcUnit.mParas(uflIndex) = " "
            mSrcUnit.mParas(uflIndex + 1) = actFlagString
            mSrcUnit.mParas(uflIndex + 2) = actingMovPoint1.ToString
            If actingMovPoint1 = actingMovPoint2 Then
                mSrcUnit.mParas(uflIndex + 3) = "-1"
            Else
                mSrcUnit.mParas(uflIndex + 3) = actingMovPoint2.ToString
            End If
        Else
            mSrcUnit.mParas(uflIndex) = actFlagString
            mSrcUnit.mParas(uflIndex + 1) = actingMovPoint1.ToString
            If actingMovPoint1 = actingMovPoint2 Then
                mSrcUnit.mParas(uflIndex + 2) = "-1"
            Else
                mSrcUnit.mParas(uflIndex + 2) = actingMovPoint2.ToString
            End If
        End If
        ' Parameter Speichern
        Call setMovValuesOfSrcUnit()
        ' The "%P" list has just been rewritten with the new flags and points. Rebuilding the view
        ' text now brings the flag letters in mParas(15) into the visible row.
        createViewPart()
        updateFooter = True

    End Function

    ''' <summary>
    ''' Returns the default view text of a new SPS row of the given type. The user type takes it
    ''' from the user ini file chosen by mMainForm.mUserParas (10, otherwise 7); when that file is
    ''' not set, it shows a message and returns "". Types without a case also give "".
    ''' </summary>
    Function getDefaultSps(ByVal spsTypeIndex As SpsUnit.SpsTypes) As String
        Dim movString As String
        movString = ""
        Select Case spsTypeIndex
            Case SpsUnit.SpsTypes.OutType
                movString = "1: A1 = EIN"
            Case SpsUnit.SpsTypes.flagType
                movString = "1: F1 = EIN"
            Case SpsUnit.SpsTypes.fbSpsType
                movString = "1: FB PSPS = EIN"
            Case SpsUnit.SpsTypes.warteBisType
                movString = "1: WARTE BIS E100"
            Case SpsUnit.SpsTypes.timerType
                movString = "1: t1 ( EIN ) = 0[1/10Sek]"
            Case SpsUnit.SpsTypes.repeatUpType
                movString = "REPEAT UP1 N= 999 STOP= A1"
            Case SpsUnit.SpsTypes.upType
                movString = "UP1 = E1"
            Case SpsUnit.SpsTypes.binType
                movString = "1: bin1 ( M1 ) = anain1"
            Case SpsUnit.SpsTypes.gotoType
                movString = "1: GOTO SPSLabel 1 = EIN"
            Case SpsUnit.SpsTypes.repeatMakroType
                movString = "1: REPEAT MAKRO1 N= 999 STOP= EIN"
            Case SpsUnit.SpsTypes.commentType
                movString = "1: --  Kommentar --"
            Case SpsUnit.SpsTypes.makroType
                movString = "1: SPSMAKRO1 = EIN"
            Case SpsUnit.SpsTypes.userType
                If mMainForm.mUserParas = 10 Then
                    If mMainForm.mIoSettings.mUserIniFile10 Is Nothing Then
                        MsgBox("vw_user.ini wurde noch nicht festgelegt")
                    Else
                        movString = mMainForm.mIoSettings.mUserIniFile10.getDefaultUser()
                    End If
                Else
                    If mMainForm.mIoSettings.mUserIniFile7 Is Nothing Then
                        MsgBox("vw_user.ini wurde noch nicht festgelegt")
                    Else
                        movString = mMainForm.mIoSettings.mUserIniFile7.getDefaultUser()
                    End If
                End If

            Case SpsUnit.SpsTypes.labelType
                movString = "1: SPSLabel 1"
            Case SpsUnit.SpsTypes.tStopType
                movString = "1: t1 ( EIN ) = STOP"
            Case SpsUnit.SpsTypes.merkerType
                movString = "1: M1 = EIN"
            Case SpsUnit.SpsTypes.counterType
                movString = "1: i1 ( EIN ) = 1"
            Case SpsUnit.SpsTypes.zangeType
                movString = "1: ZANGE1 AUF = EIN"
            Case SpsUnit.SpsTypes.vergleichType
                movString = "1: F1 = 1 > 2"
            Case SpsUnit.SpsTypes.pulsType
                movString = "1: Puls A1 = Pegel: EIN Zeit:1 [1/10Sek]"
            Case SpsUnit.SpsTypes.fbOnlType
                movString = "FB ONL = EIN"
            Case SpsUnit.SpsTypes.warteOnlType
                movString = "WARTE ONL EIN"
            Case SpsUnit.SpsTypes.warteZeitType
                movString = "1: WARTE ( EIN ) ZEIT 1 [1/10Sek]"
            Case SpsUnit.SpsTypes.verriegelungeinType
                movString = "VERR. 1 : ROB : EIN Warte bis E1 dann A1= AUS Prio: 1"
            Case SpsUnit.SpsTypes.anaKonstType
                movString = "1: ana1 ( EIN ) = KONST: 1[mV]"
            Case SpsUnit.SpsTypes.anaVpropDelayType
                ' From archive type 256 on, this default carries the "1: " number prefix that the
                ' other numbered defaults use.
                If mArchivType >= 256 Then
                    movString = "1: ana1 ( EIN ) = VPROP: 100 [mm/Sek] OFFS: 0 [mV] DELAY:-100[ms]"
                Else
                    movString = "ana1 ( EIN ) = VPROP: 100 [mm/Sek] OFFS: 0 [mV] DELAY:-100[ms]"
                End If
            Case SpsUnit.SpsTypes.anaVpropType
                movString = "1: ana1 ( EIN ) = VPROP: 1 [mm/Sek] OFFS: 0[mV]"
            Case SpsUnit.SpsTypes.anaKstpType
                movString = "1: ana1 ( EIN ) = KST+P: 1 [mV] PENDEL: 1[mV]"
            Case SpsUnit.SpsTypes.pendelnType
                movString = "Pendeln EIN Figur: 1 Amplitude: 1 [mm] Periode: 1 [mm] Ebene: 0[o]"
            Case SpsUnit.SpsTypes.bsType
                movString = "BS A1 ( EIN ) = EIN Schaltpkt: 0 [mm]: 0[ms]"
            Case SpsUnit.SpsTypes.bsanaType
                movString = "BS ana_vprop1 ( S1 ) = ana3 Schaltpkt: 0 [mm]: 0[ms]"
            Case SpsUnit.SpsTypes.verriegelungausType
                movString = "1: VERR. 1 : ROB : AUS"
            Case SpsUnit.SpsTypes.iBusAlternativ
                movString = "1: IBG 1 . 1 EIN"
            Case SpsUnit.SpsTypes.servozange
                movString = "1: SERVOZANGE PRG. bin1 = 1"
            Case SpsUnit.SpsTypes.warteZeit3Type
                movString = "1: WARTE ZEIT 1 [1/10Sek]"
        End Select

        getDefaultSps = movString

    End Function

    ''' <summary>
    ''' Allowed only for motion kinds; other kinds throw. It takes the insert order and the default
    ''' unit of spsType from mSpsUnit and places the unit with insertSrcUnitAt, which leaves the new
    ''' index in spsIndex. Returns the inserted unit, or Nothing when there is no default or the
    ''' insert fails; a failed insert also shows a message box.
    ''' </summary>
    Function insertSpsUnit(ByVal spsType As SpsUnit.SpsTypes, ByRef spsIndex As Integer) As SrcUnit
        Dim InsertOrder As Integer
        Dim SpsSrcUnit As SrcUnit
        If mMovType And mBewegungen Then
            InsertOrder = mSpsUnit.mInsertOrder(spsType)
            SpsSrcUnit = mSpsUnit.getDefaultSpsSrcUnit(spsType)
            If SpsSrcUnit Is Nothing Then
                insertSpsUnit = Nothing
            ElseIf Not insertSrcUnitAt(spsIndex, SpsSrcUnit, InsertOrder) Then
                MsgBox("SPS insert Error")
                insertSpsUnit = Nothing
            Else
                insertSpsUnit = SpsSrcUnit
            End If
        Else
            Throw New Exception("Sps-Zeilen einfügen hier nicht erlaubt")
        End If
    End Function

    ''' <summary>
    ''' Counts the children whose SPS type is 36.
    ''' </summary>
    Function getServozangeCount() As Integer
        Dim servoCount As Integer
        servoCount = 0
        For Each curSrcUnit As SrcUnit In mSrcUnit.mSrcUnits
            If mSpsUnit.getSpsType(curSrcUnit.mStartLine) = 36 Then
                servoCount = servoCount + 1
            End If
        Next
        getServozangeCount = servoCount
    End Function

    ''' <summary>
    ''' Counts the children whose SPS type is 24.
    ''' </summary>
    Function getFbOnlCount() As Integer
        Dim fbOnlCount As Integer
        fbOnlCount = 0
        For Each curSrcUnit As SrcUnit In mSrcUnit.mSrcUnits
            If mSpsUnit.getSpsType(curSrcUnit.mStartLine) = 24 Then
                fbOnlCount = fbOnlCount + 1
            End If
        Next
        getFbOnlCount = fbOnlCount
    End Function

    ''' <summary>
    ''' Renumbers the "FOLD n:" child rows from 1 in child order and leaves other rows, such as the
    ''' "{H}" footer, unchanged: rows numbered 3 and 7 on either side of the footer become 1 and 2.
    ''' It then stores the trigger call number through setSpsCallCounterPara.
    ''' </summary>
    Function spsAndCallRenum(ByRef spsCallCounter As Integer) As Boolean
        Dim foldRegex As Regex
        Dim movString As String
        Dim spsCount As Integer

        foldRegex = New Regex("FOLD\s+\d+:")
        spsCount = 1
        For Each curSrcUnit As SrcUnit In mSrcUnit.mSrcUnits
            If foldRegex.IsMatch(curSrcUnit.mStartLine) Then
                movString = "FOLD " & spsCount & ":"
                curSrcUnit.mStartLine = foldRegex.Replace(curSrcUnit.mStartLine, movString)
                spsCount = spsCount + 1
            End If
        Next
        Call setSpsCallCounterPara(spsCallCounter)
        spsAndCallRenum = True
    End Function

    ''' <summary>
    ''' Replaces each "Wzg=" and each "Base=" followed by digits in the start line with the given
    ''' values. A line without them stays unchanged.
    ''' </summary>
    Sub setWzgBase(ByVal aWzg As String, ByVal aBase As String)
        Dim wzgRegEx As New Regex("Wzg=\d+")
        Dim baseRegEx As New Regex("Base=\d+")
        mSrcUnit.mStartLine = wzgRegEx.Replace(mSrcUnit.mStartLine, "Wzg=" & aWzg)
        mSrcUnit.mStartLine = baseRegEx.Replace(mSrcUnit.mStartLine, "Base=" & aBase)
    End Sub

    ''' <summary>
    ''' Digits after the first "Base=" are appended to an initial "0", so "Base=5" yields "05" and a
    ''' line without "Base=" yields "0".
    ''' </summary>
    Public Function getBase() As String
        Dim valueAllowChars As String = "0123456789"
        Dim spsPos As Integer
        Dim point As String
        point = "0"
        spsPos = mSrcUnit.mStartLine.IndexOf("Base=")
        If spsPos > 0 Then
            spsPos = spsPos + 5
            For spsPos = spsPos To mSrcUnit.mStartLine.Length - 1
                If Not valueAllowChars.Contains(mSrcUnit.mStartLine(spsPos)) Then
                    Exit For
                End If
                point = point & mSrcUnit.mStartLine(spsPos)
            Next
        End If
        getBase = point
    End Function


    ''' <summary>
    ''' Reads the digits after the first "Wzg="; in the template lines, that occurrence is in the
    ''' view text before "%P". The default PTP line gives "1", and a line without "Wzg=" gives "".
    ''' </summary>
    Public Function getWzg() As String
        Dim valueAllowChars As String = "0123456789"
        Dim spsPos As Integer
        Dim point As String
        point = ""
        spsPos = mSrcUnit.mStartLine.IndexOf("Wzg=")
        If spsPos > 0 Then
            spsPos = spsPos + 4
            For spsPos = spsPos To mSrcUnit.mStartLine.Length - 1
                If Not valueAllowChars.Contains(mSrcUnit.mStartLine(spsPos)) Then
                    Exit For
                End If
                point = point & mSrcUnit.mStartLine(spsPos)
            Next
        End If
        getWzg = point
    End Function

    ''' <summary>
    ''' Stores the call number in mParas(18), which is parameter 19, or in mParas(19) for LIN
    ''' SUCHEN; archive types from 128 up move both by two, as in getPoints and updateFooter.
    ''' The counter is raised before it is stored, so starting from 0 the first trigger move
    ''' gets 1. "-1" marks a move without a trigger.
    ''' </summary>
    Overridable Function setSpsCallCounterPara(ByRef spsCallCounter As Integer) As Boolean
        'Zählt die SrcUnits für die Triggeransteuerung.
        Dim aTriggerIndex As Integer          'Index des SPS-Call in mParas
        ' Example: LIN SUCHEN at archive type 128 writes mParas(21), which is parameter 22. The
        ' other kinds below type 128 write mParas(18), which the PTP and LIN templates fill with 1
        ' and -1.
        aTriggerIndex = 0
        If mMovType = movTypes.LinSuchen Then
            aTriggerIndex = 1
        End If
        If mArchivType >= 128 Then
            aTriggerIndex = aTriggerIndex + 2
        End If
        If mSrcUnit.mSpsFlags.mHasSpsTrig Then
            spsCallCounter = spsCallCounter + 1
            mSrcUnit.mParas(18 + aTriggerIndex) = spsCallCounter.ToString
        Else
            mSrcUnit.mParas(18 + aTriggerIndex) = "-1"  ' kein Trigger vorhanden
        End If

    End Function

    ''' <summary>
    ''' Initialisation lines placed in front of the move at point 0: an SPS_FERTIG reset, interrupt
    ''' 10 declared and switched on, the init calls, and a trigger that sets P0_MERKER. Archive
    ''' types below 65 watch $CYCFLAG[30], and others watch $CYCFLAG[254].
    ''' </summary>
    Overridable Function getFirstFooterLines() As List(Of SrcUnitBase)
        Dim tmpSrcUnit As SrcUnit
        Dim returnList As List(Of SrcUnitBase)
        returnList = New List(Of SrcUnitBase)

        tmpSrcUnit = New SrcUnit("        SPS_FERTIG = FALSE")
        returnList.Add(tmpSrcUnit)

        If mArchivType < 65 Then
            tmpSrcUnit = New SrcUnit("         INTERRUPT DECL 10 WHEN $CYCFLAG[30]==FALSE DO VW(#FB_STOP,TRUE)")
        Else
            tmpSrcUnit = New SrcUnit("         INTERRUPT DECL 10 WHEN $CYCFLAG[254]==FALSE DO VW(#FB_STOP,TRUE)")
        End If
        returnList.Add(tmpSrcUnit)
        tmpSrcUnit = New SrcUnit("         INTERRUPT ON 10")
        returnList.Add(tmpSrcUnit)
        tmpSrcUnit = New SrcUnit("        INT10 = TRUE")
        returnList.Add(tmpSrcUnit)
        tmpSrcUnit = New SrcUnit("         VW(#VW_INIT,TRUE)")
        returnList.Add(tmpSrcUnit)
        tmpSrcUnit = New SrcUnit("         VW_USR_R (#USR_INIT)")
        returnList.Add(tmpSrcUnit)
        tmpSrcUnit = New SrcUnit("         TRIGGER  WHEN DISTANCE=1 DELAY=-0.1 DO P0_MERKER=TRUE")
        returnList.Add(tmpSrcUnit)
        getFirstFooterLines = returnList
    End Function

    ''' <summary>
    ''' Empty SPS row numbered "FOLD 1:", which spsAndCallRenum renumbers together with the other
    ''' rows.
    ''' </summary>
    Function getDefaultLeerSps() As SrcUnit
        Dim tempSrcUnit As SrcUnit
        tempSrcUnit = New SrcUnit("      ;FOLD 1: ;%{SE}%MKUKATPVW")
        tempSrcUnit.mEndLine = "      ;ENDFOLD"
        getDefaultLeerSps = tempSrcUnit
    End Function

    ''' <summary>
    ''' Empty footer block. The "{H}" marker is what getFooter and clearSps look for.
    ''' </summary>
    Function getDefaultFooter() As SrcUnit
        Dim tempSrcUnit As SrcUnit
        tempSrcUnit = New SrcUnit("      ;FOLD {H}")
        tempSrcUnit.mEndLine = "      ;ENDFOLD"
        getDefaultFooter = tempSrcUnit
    End Function

    ''' <summary>
    ''' Template PTP block. Its view text is what createViewRow produces from its own parameters,
    ''' and parameters 17 to 19 hold point 0, "-1" for the second point and 1 in the trigger slot.
    ''' Its children are an empty SPS row and the footer.
    ''' </summary>
    Overridable Function getDefaultPtpSrcUnit() As SrcUnit
        Dim tempSrcUnit As SrcUnit
        tempSrcUnit = New SrcUnit("   ;FOLD PTP VB=100% VE=0% ACC=100% Wzg=1 SPSTrig=0[1/100s] ;%{P}%MKUKATPVW,%CMOVE,%VPTP,%P 1:1, 2: VB=, 3:100, 4:%, 5: VE=, 6:0, 7:%, 8: ACC=, 9:100, 10:%, 11: Wzg=, 12:1, 13: SPSTrig=, 14:0, 15:[1/100s], 16: , 17:0, 18:-1, 19:1")
        tempSrcUnit.mEndLine = "   ;ENDFOLD"
        tempSrcUnit.mSrcUnits.Add(getDefaultLeerSps())
        tempSrcUnit.mSrcUnits.Add(getDefaultFooter())
        getDefaultPtpSrcUnit = tempSrcUnit
    End Function

    ''' <summary>
    ''' LIN template with the same children as the PTP one; its parameter 1 is "2", matching
    ''' parseLinCirValues.
    ''' </summary>
    Overridable Function getDefaultLinSrcUnit() As SrcUnit
        Dim tempSrcUnit As SrcUnit
        tempSrcUnit = New SrcUnit("   ;FOLD LIN VB=1750[mm/s] VE=0% ACC=1% Wzg=1 SPSTrig=0[1/100s]  ;%{P}%MKUKATPVW,%CMOVE,%VLIN,%P 1:2, 2: VB=, 3:1750, 4:[mm/s], 5: VE=, 6:0, 7:%, 8: ACC=, 9:1, 10:%, 11: Wzg=, 12:1, 13: SPSTrig=, 14:0, 15:[1/100s], 16: , 17:3, 18:-1, 19:-1")
        tempSrcUnit.mEndLine = "   ;ENDFOLD"
        tempSrcUnit.mSrcUnits.Add(getDefaultLeerSps())
        tempSrcUnit.mSrcUnits.Add(getDefaultFooter())
        getDefaultLinSrcUnit = tempSrcUnit
    End Function

    ''' <summary>
    ''' CIR template. Parameters 17 and 18 carry two point numbers, 4 and 5, as updateFooter stores
    ''' them for start lines containing "CIR".
    ''' </summary>
    Overridable Function getDefaultCirSrcUnit() As SrcUnit
        Dim tempSrcUnit As SrcUnit
        tempSrcUnit = New SrcUnit("   ;FOLD CIR VB=1750[mm/s] VE=0% ACC=1% Wzg=1 SPSTrig=0[1/100s]  ;%{P}%MKUKATPVW,%CMOVE,%VCIR,%P 1:3, 2: VB=, 3:1750, 4:[mm/s], 5: VE=, 6:0, 7:%, 8: ACC=, 9:1, 10:%, 11: Wzg=, 12:1, 13: SPSTrig=, 14:0, 15:[1/100s], 16: , 17:4, 18:5, 19:-1")
        tempSrcUnit.mEndLine = "   ;ENDFOLD"
        tempSrcUnit.mSrcUnits.Add(getDefaultLeerSps())
        tempSrcUnit.mSrcUnits.Add(getDefaultFooter())
        getDefaultCirSrcUnit = tempSrcUnit
    End Function

    ''' <summary>
    ''' KLIN template with the Genau entry in the slot the other motions use for VE.
    ''' </summary>
    Overridable Function getDefaultKlinSrcUnit() As SrcUnit
        Dim tempSrcUnit As SrcUnit
        tempSrcUnit = New SrcUnit("   ;FOLD KLIN VB=1750[mm/s] Genau=1[mm] ACC=1% Wzg=1 SPSTrig=0[1/100s]  ;%{P}%MKUKATPVW,%CMOVE,%VKLIN,%P 1:4, 2: VB=, 3:1750, 4:[mm/s], 5: Genau=, 6:1, 7:[mm], 8: ACC=, 9:1, 10:%, 11: Wzg=, 12:1, 13: SPSTrig=, 14:0, 15:[1/100s], 16: , 17:6, 18:-1, 19:-1")
        tempSrcUnit.mEndLine = "   ;ENDFOLD"
        tempSrcUnit.mSrcUnits.Add(getDefaultLeerSps())
        tempSrcUnit.mSrcUnits.Add(getDefaultFooter())
        getDefaultKlinSrcUnit = tempSrcUnit
    End Function

    Overridable Function getDefaultKcirSrcUnit() As SrcUnit
        Dim tempSrcUnit As SrcUnit
        tempSrcUnit = New SrcUnit("   ;FOLD KCIR VB=1750[mm/s] Genau=1[mm] ACC=1% Wzg=1 SPSTrig=0[1/100s]  ;%{P}%MKUKATPVW,%CMOVE,%VKCIR,%P 1:5, 2: VB=, 3:1750, 4:[mm/s], 5: Genau=, 6:1, 7:[mm], 8: ACC=, 9:1, 10:%, 11: Wzg=, 12:1, 13: SPSTrig=, 14:0, 15:[1/100s], 16: , 17:7, 18:8, 19:-1")
        tempSrcUnit.mEndLine = "   ;ENDFOLD"
        tempSrcUnit.mSrcUnits.Add(getDefaultLeerSps())
        tempSrcUnit.mSrcUnits.Add(getDefaultFooter())
        getDefaultKcirSrcUnit = tempSrcUnit
    End Function

    ''' <summary>
    ''' LIN SUCHEN template. Point 9 sits in parameter 18, -1 in parameter 19 and the value 3 in
    ''' parameter 20, one slot later than for the other motions.
    ''' </summary>
    Overridable Function getDefaultLinSuchenSrcUnit() As SrcUnit
        Dim tempSrcUnit As SrcUnit
        tempSrcUnit = New SrcUnit("   ;FOLD LIN SUCHEN VB=1750[mm/s] Wzg=1 Fern=M99 Vred=10% Nah=M5  ;%{P}%MKUKATPVW,%CSUCHEN,%VSUCHEN,%P 1:LIN SUCHEN, 2: VB=, 3:1750, 4:[mm/s], 5: Wzg=, 6:1, 7: Fern=, 8:2, 9:99, 10: Vred=, 11:10, 12:%, 13: Nah=, 14:2, 15:5, 16: , 17: , 18:9, 19:-1, 20:3")
        tempSrcUnit.mEndLine = "   ;ENDFOLD"
        tempSrcUnit.mSrcUnits.Add(getDefaultLeerSps())
        tempSrcUnit.mSrcUnits.Add(getDefaultFooter())
        getDefaultLinSuchenSrcUnit = tempSrcUnit
    End Function


    ''' <summary>
    ''' Fixed Folgenstart block with its code as direct children and no "{H}" child, so getFooter
    ''' returns the block itself for it.
    ''' </summary>
    Function getFolgenstart() As SrcUnit
        Dim tempSrcUnit As SrcUnit
        tempSrcUnit = New SrcUnit("   ;FOLD Warte auf Folgenstart ;%{SE}%MKUKATPVW,%C,%V")
        tempSrcUnit.mEndLine = "   ;ENDFOLD"
        tempSrcUnit.mSrcUnits.Add(New SrcUnit("      VW (#VW_AUE_WAIT,TRUE )"))
        tempSrcUnit.mSrcUnits.Add(New SrcUnit("      IF N_VW==TRUE THEN"))
        tempSrcUnit.mSrcUnits.Add(New SrcUnit("         GOTO PEXIT"))
        tempSrcUnit.mSrcUnits.Add(New SrcUnit("      ENDIF"))
        getFolgenstart = tempSrcUnit
    End Function

    ''' <summary>
    ''' Jump template whose "{H}" child already holds the shape of code that updateSprungFooter
    ''' writes, with the condition written as TRUE.
    ''' </summary>
    Function getDefaultSprungSrcUnit() As SrcUnit
        Dim tempSrcUnit As SrcUnit
        Dim footerSrcUnit As SrcUnit

        tempSrcUnit = New SrcUnit("   ;FOLD GOTO Label 1 = EIN ;%{PSE}%MKUKATPVW,%CCONTROL,%VJUMP,%P 1:GOTO Label, 2:1, 3:=, 4:1, 5:1")
        tempSrcUnit.mEndLine = "   ;ENDFOLD"
        footerSrcUnit = New SrcUnit("      ;FOLD  ;%{H}")
        footerSrcUnit.mEndLine = "      ;ENDFOLD"
        footerSrcUnit.mSrcUnits.Add(New SrcUnit("         CONTINUE"))
        footerSrcUnit.mSrcUnits.Add(New SrcUnit("         IF TRUE THEN"))
        footerSrcUnit.mSrcUnits.Add(New SrcUnit("            CONTINUE"))
        footerSrcUnit.mSrcUnits.Add(New SrcUnit("            GOTO Label1"))
        footerSrcUnit.mSrcUnits.Add(New SrcUnit("         ENDIF"))
        tempSrcUnit.mSrcUnits.Add(footerSrcUnit)
        getDefaultSprungSrcUnit = tempSrcUnit
    End Function

    ''' <summary>
    ''' Expert template with no children and no "%P" list, so getMovValuesOfSrcUnit yields an empty
    ''' mParas for it.
    ''' </summary>
    Function getDefaultExpertUnit() As SrcUnit
        Dim tempSrcUnit As SrcUnit
        tempSrcUnit = New SrcUnit(";FOLD New Expertfold ;%{PSE}%MKUKATPVW,%CUSER,%VEXPERT")
        tempSrcUnit.mEndLine = ";ENDFOLD"
        getDefaultExpertUnit = tempSrcUnit
    End Function

    ''' <summary>
    ''' Comment template whose footer holds the M_COMMENT line for the same text as parameter 2.
    ''' </summary>
    Function getDefaultMovComment() As SrcUnit
        Dim tempSrcUnit As SrcUnit
        Dim footerSrcUnit As SrcUnit
        tempSrcUnit = New SrcUnit("   ;FOLD -- Neuer Kommentar -- ;%{PSE}%MKUKATPVW,%CVW_COM,%VCOMMENT,%P 1:Comment:, 2:Neuer Kommentar")
        tempSrcUnit.mEndLine = "   ;ENDFOLD"

        footerSrcUnit = New SrcUnit("      ;FOLD {H}")
        footerSrcUnit.mEndLine = "      ;ENDFOLD"

        footerSrcUnit.mSrcUnits.Add(New SrcUnit("M_COMMENT(""Neuer Kommentar"")"))
        tempSrcUnit.mSrcUnits.Add(footerSrcUnit)
        getDefaultMovComment = tempSrcUnit
    End Function

    ''' <summary>
    ''' Label template whose footer already holds "Label1:", as updateFooter writes it for label 1.
    ''' </summary>
    Function getDefaultLabelSrcUnit() As SrcUnit
        Dim tempSrcUnit As SrcUnit
        Dim footerSrcUnit As SrcUnit
        tempSrcUnit = New SrcUnit("   ;FOLD Label 1 ;%{PSE}%MKUKATPVW,%CCONTROL,%VLABEL,%P 1:Label, 2:1")
        tempSrcUnit.mEndLine = "   ;ENDFOLD"
        footerSrcUnit = New SrcUnit("      ;FOLD  ;%{H}")
        footerSrcUnit.mEndLine = "      ;ENDFOLD"

        footerSrcUnit.mSrcUnits.Add(New SrcUnit("         Label1:"))
        tempSrcUnit.mSrcUnits.Add(footerSrcUnit)
        getDefaultLabelSrcUnit = tempSrcUnit
    End Function

    ''' <summary>
    ''' Returns a template for the motion, jump and label kinds, and Nothing for others, including
    ''' Kptp, Comment, Folgenstart and Expert.
    ''' </summary>
    Function getDefaultMovSrcUnit(ByVal aMovType As movTypes) As SrcUnit
        Dim tempSrcUnit As SrcUnit

        Select Case aMovType
            Case movTypes.Ptp
                tempSrcUnit = getDefaultPtpSrcUnit()
            Case movTypes.Lin
                tempSrcUnit = getDefaultLinSrcUnit()
            Case movTypes.Circ
                tempSrcUnit = getDefaultCirSrcUnit()
            Case movTypes.Klin
                tempSrcUnit = getDefaultKlinSrcUnit()
            Case movTypes.Kcirc
                tempSrcUnit = getDefaultKcirSrcUnit()
            Case movTypes.LinSuchen
                tempSrcUnit = getDefaultLinSuchenSrcUnit()
            Case movTypes.Sprung
                tempSrcUnit = getDefaultSprungSrcUnit()
            Case movTypes.Label
                tempSrcUnit = getDefaultLabelSrcUnit()
            Case Else
                tempSrcUnit = Nothing
        End Select

        getDefaultMovSrcUnit = tempSrcUnit
    End Function

    ''' <summary>
    ''' Only the start line is copied, so children and mParas stay as they are. aMovType must be one
    ''' of the kinds getDefaultMovSrcUnit builds, because its result is used directly.
    ''' </summary>
    Overridable Sub setDefaultStartLine(ByVal aMovType As movTypes)
        Dim tmpSrcUnit As SrcUnit
        tmpSrcUnit = getDefaultMovSrcUnit(aMovType)
        mSrcUnit.mStartLine = tmpSrcUnit.mStartLine
    End Sub

    ''' <summary>
    ''' Returns an ErrClass reported at rownum + 1 of the first jump without a label, or Nothing.
    ''' With an empty Spruenge, tempSprungLabel stays Nothing and Nothing is returned.
    ''' </summary>
    Function checkSpsLabelAndSpruenge( _
        ByVal Labels As UniqueElementList, _
        ByVal Spruenge As ArrayList) As ErrClass
        'Überprüfung, ob die Sprungziele existieren
        'jeder Eintrag in Spruenge benötigt einen entsprechenden Eintrag in Labels
        Dim err As Boolean
        Dim tempSprungLabel As SprungLabel
        Dim mErr As ErrClass

        ' Here err means that a matching label was found. The inner loop looks for a label with
        ' the same number, and the outer loop stops at the first jump without one, leaving
        ' tempSprungLabel on that jump, or on the last jump when every jump matched.
        err = False
        tempSprungLabel = Nothing
        For Each tempSprungLabel In Spruenge
            err = False
            For Each tempLabel As SprungLabel In Labels
                If tempLabel.number = tempSprungLabel.number Then
                    err = True
                End If
            Next
            If Not err Then
                Exit For
            End If
        Next
        If Not err AndAlso TypeOf tempSprungLabel Is SprungLabel Then
            mErr = New ErrClass(tempSprungLabel.rownum + 1, MyLocals.MUnoGoal)
        Else
            mErr = Nothing
        End If
        checkSpsLabelAndSpruenge = mErr
    End Function

End Class
