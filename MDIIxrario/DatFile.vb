''' <summary>
''' Holds a text data file as one SrcUnit per line under a single root unit, and edits those lines
''' in place by matching their text with regular expressions and prefixes. Coordinate lines (E6POS,
''' optionally after DECL) and parameter lines (VW_MPARA_TYP) are addressed by the number that
''' follows " P". Lookup, insertion, removal, relabelling and reordering all walk the root's
''' mSrcUnits list, which is the state every method shares. The constructor loads the file at once,
''' and nothing reaches disk until save or SaveAsDatFile writes out each unit's GetLines(0).
''' CoordValuePair is a separate name/value holder that records whether its value parses as a
''' number.
''' </summary>
Public Class CoordValuePair
    Public mName As String
    Public mValue As String
    ''' <summary>
    ''' Starts True; only the constructor clears it, and isValid reports it.
    ''' </summary>
    Dim mValid As Boolean = True

    Public Sub New(ByVal aName As String, ByVal aValue As String)
        mName = aName
        mValue = aValue
        'Check whether string is a number
        Dim lIndex As Integer = aValue.IndexOf("B")
        ' The parse runs only when "B" is absent (IndexOf gives -1) or is the first character (0).
        ' "12B" skips the parse and stays valid, while "abc" throws in Double.Parse and marks the
        ' pair invalid; the parsed number itself is discarded.
        Try
            If lIndex <= 0 Then
                Dim lNumber As Double = Double.Parse(aValue)
            End If
        Catch lEx As Exception
            mValid = False
        End Try
        ' VB string "=" treats Nothing and "" as equal, so an empty name or value also makes the
        ' pair invalid.
        If mName = Nothing Or mValue = Nothing Then mValid = False
    End Sub

    Public Function isValid() As Boolean
        Return mValid
    End Function
End Class
''' <summary>
''' Every edit below goes through mSrcUnit.mSrcUnits, and the For Each loops cast each element to
''' SrcUnit.
''' </summary>
Public Class DatFile


    'FileName 
    Public mdatFilenameLong As String
    ''' <summary>
    ''' Root unit whose mSrcUnits holds one child SrcUnit per file line; the raw line text lives in
    ''' each child's mStartLine.
    ''' </summary>
    Public mSrcUnit As New SrcUnit("Dateianfang")
    ''' <summary>
    ''' Set from the file name by LoadDatFile; when True, refreshDatLabels numbers labels from 1
    ''' instead of 0.
    ''' </summary>
    Public mIsUp As Boolean = False
    'Constructor with filename as string
    Public Sub New(ByVal adatFilenameLong As String)
        mdatFilenameLong = adatFilenameLong
        mSrcUnit.mEndLine = "Dateiende"
        ' Runs after mdatFilenameLong and mEndLine are set, because LoadDatFile reads the file
        ' name.
        LoadDatFile()

    End Sub

    Public Overridable Sub LoadDatFile()

        Dim lSrcParts() As String = mdatFilenameLong.Split("\"c)
        If lSrcParts.Length > 0 Then
            If lSrcParts.Last().ToLower.StartsWith("up") Then
                mIsUp = True
            Else
                mIsUp = False
            End If
        End If

        Try

            'Open a streamreader to load the DatFile
            Dim fileStream As New IO.FileStream(mdatFilenameLong, IO.FileMode.Open, IO.FileAccess.Read)
            ' The stream opens before the list is cleared, so a file that cannot be opened keeps
            ' the previously loaded lines, while an error during reading leaves only the lines
            ' read so far.
            Dim sr As New IO.StreamReader(CType(fileStream, IO.Stream))
            'Create temporary list of SrcUnits for the .DATfile
            mSrcUnit.mSrcUnits.Clear()
            Dim lSrcUnit As SrcUnit
            'Read the .DATfile line by line into the list
            While sr.Peek <> -1
                lSrcUnit = New SrcUnit(sr.ReadLine())
                mSrcUnit.mSrcUnits.Add(lSrcUnit)
            End While
            'Close StreamReader and FileStream
            sr.Close()
            fileStream.Close()
        Catch lEx As System.Exception
            ' The error is shown in a message box and not rethrown, so the constructor still
            ' returns normally.
            MsgBox(lEx.Message)
        End Try

    End Sub
#Region "Unitmanagement"

    Public Sub replaceCoordSrcUnit(ByVal aCoordSrcUnit As SrcUnit)
        Dim lParts() As String = aCoordSrcUnit.mStartLine.Split("="c)

        ' The text before the first "=", followed by "=", is used as the pattern, and every
        ' matching line is replaced, not just the first.
        Dim lRegExNewCoord As New Text.RegularExpressions.Regex(lParts(0).TrimEnd() & "\s*=")
        ' Example: "DECL E6POS P3={X 1}" gives the pattern "DECL E6POS P3\s*=", which also matches
        ' "DECL E6POS P3 = {X 0}". Only mStartLine changes, so the matched units keep their
        ' position.
        For Each lSrcUnit As SrcUnit In mSrcUnit.mSrcUnits
            If lRegExNewCoord.IsMatch(lSrcUnit.mStartLine) Then
                lSrcUnit.mStartLine = aCoordSrcUnit.mStartLine
            End If
        Next
    End Sub


    Public Function insertSrcUnitsAt(ByVal point As String, ByVal newSrcUnits As List(Of SrcUnitBase), ByVal anhaengen As Boolean) As Boolean
        ' CInt throws on a non-numeric point. With point "5" and anhaengen True, the search below
        ' looks for P6, so the new units land before point 6's first line.
        Dim lPointIndex As Integer = CInt(point)
        If anhaengen Then
            lPointIndex = lPointIndex + 1
        End If
        Dim lPoint As String = CStr(lPointIndex)
        Dim lRegExNewCoord As New Text.RegularExpressions.Regex("(VW_MPARA_TYP|E6POS) P" & lPoint)
        Dim lCount As Integer = -1

        For Each lSrcUnit As SrcUnit In mSrcUnit.mSrcUnits
            lCount += 1
            If lRegExNewCoord.IsMatch(lSrcUnit.mStartLine) Then
                ' The new units go before the first matching unit. The immediate Return is
                ' required because the list has just changed under the For Each, and continuing
                ' the loop would throw.
                mSrcUnit.mSrcUnits.InsertRange(lCount, newSrcUnits)
                Return True
            End If
        Next
        'Insert before End Block
        mSrcUnit.mSrcUnits.InsertRange(mSrcUnit.mSrcUnits.Count - 1, newSrcUnits)

        ' Returns True on both paths; only a thrown exception signals failure.
        Return True
    End Function

    Public Sub setComment(ByVal aComment As String)
        Dim lFound As Boolean = False
        For Each lSrcUnit As SrcUnit In mSrcUnit.mSrcUnits
            If lSrcUnit.mStartLine.Trim.StartsWith("&COMMENT") Then
                lSrcUnit.mStartLine = aComment
                lFound = True
                Exit For
            End If
        Next
        If lFound = False Then
            Dim lNewSrcUnit As New SrcUnit(aComment)
            ' Index 2 places the new comment as the third unit, after the first two lines, so the
            ' list needs at least two units.
            mSrcUnit.mSrcUnits.Insert(2, lNewSrcUnit)
        End If
    End Sub

    Public Function getMaxSps() As Integer
        Dim lCoordVarName As String = "INT VW_MAX_SPS"
        For Each lSrcUnit As SrcUnit In mSrcUnit.mSrcUnits
            If lSrcUnit.mStartLine.Trim.StartsWith(lCoordVarName) Then
                ' Takes the text after the first "="; "INT VW_MAX_SPS = 12" gives " 12", and
                ' Integer.Parse accepts the surrounding spaces and returns 12.
                Return Integer.Parse(lSrcUnit.mStartLine.Split("="c)(1))
            End If
        Next
        ' A missing variable yields 0 rather than an error.
        Return (0)
    End Function

    Public Sub setMaxSps(ByVal maxValue As Integer)
        Dim lName As String = "INT VW_MAX_SPS"
        For Each lSrcUnit As SrcUnit In mSrcUnit.mSrcUnits
            If lSrcUnit.mStartLine.Trim.StartsWith(lName) Then
                ' Every matching line is rewritten, which drops its indentation and anything after
                ' the value; nothing reports a miss.
                lSrcUnit.mStartLine = "INT VW_MAX_SPS = " & maxValue
            End If
        Next

    End Sub
    Public Function setNextFreeSps(ByVal nextFreeSps As String) As Boolean
        For Each lSrcUnit As SrcUnit In mSrcUnit.mSrcUnits
            ' Only the first match is rewritten; False tells the caller the variable is absent.
            If lSrcUnit.mStartLine.Trim.StartsWith("INT VW_NFREE_SPS") Then
                lSrcUnit.mStartLine = "INT VW_NFREE_SPS = " & nextFreeSps
                Return True
            End If
        Next
        Return False
    End Function

    Public Function setNextFreePoint(ByVal nextFreePoint As String) As Boolean
        For Each lSrcUnit As SrcUnit In mSrcUnit.mSrcUnits
            ' Same pattern as setNextFreeSps; refreshDatLabels calls this with the number after
            ' the last coordinate label.
            If lSrcUnit.mStartLine.Trim.StartsWith("INT VW_NEXT_FREE") Then
                lSrcUnit.mStartLine = "INT VW_NEXT_FREE = " & nextFreePoint
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Clean The DAT File from unused points and order the points
    ''' </summary>
    ''' <param name="aPointList"></param>
    Public Sub cleanDatFile(ByVal aPointList As List(Of MovPoints))

        Dim lNewSrcUnits As List(Of SrcUnitBase) = New List(Of SrcUnitBase)
        For Each lMovPoint As MovPoints In aPointList
            ' All lookups run before removeCoordSrcUnits. After that call these units can no
            ' longer be found. A missing parameter is skipped, while a missing coordinate
            ' throws.
            Dim lParamSrcUnit As SrcUnit = getParaSrcUnitOfPoint(lMovPoint.p1)
            Dim lPointSrcUnit As SrcUnit = getCoordSrcUnitOfPoint(CInt(lMovPoint.p1))
            ' Order example: the list [(3,-1),(1,2)] collects para3, coord3, then coord1, coord2,
            ' para1, para2. In the paired case both coordinates come before both parameters.
            If lMovPoint.p2 <> "-1" Then
                Dim lParamSrcUnit2 As SrcUnit = getParaSrcUnitOfPoint(lMovPoint.p2)
                Dim lPointSrcUnit2 As SrcUnit = getCoordSrcUnitOfPoint(CInt(lMovPoint.p2))
                lNewSrcUnits.Add(lPointSrcUnit)
                lNewSrcUnits.Add(lPointSrcUnit2)
                If lParamSrcUnit IsNot Nothing Then lNewSrcUnits.Add(lParamSrcUnit)
                If lParamSrcUnit2 IsNot Nothing Then lNewSrcUnits.Add(lParamSrcUnit2)
            Else
                If lParamSrcUnit IsNot Nothing Then lNewSrcUnits.Add(lParamSrcUnit)
                lNewSrcUnits.Add(lPointSrcUnit)
            End If
        Next
        ' Drops every coordinate and parameter line, including those of points not in aPointList,
        ' which therefore vanish from the file.
        removeCoordSrcUnits()
        ' The collected units go back just before the last unit, in the order gathered above.
        mSrcUnit.mSrcUnits.InsertRange(mSrcUnit.mSrcUnits.Count - 1, lNewSrcUnits)

    End Sub

#End Region
#Region "Parameters"
    Public Function getDatPointList() As ArrayList
        Dim lNumList As String = "0123456789"
        Dim lRegEx As New System.Text.RegularExpressions.Regex("DECL VW_MPARA_TYP")
        Dim lPointList As ArrayList = New ArrayList
        For Each lSrcUnit As SrcUnit In mSrcUnit.mSrcUnits
            If lRegEx.IsMatch(lSrcUnit.mStartLine) Then
                ' Takes the first " P" in the line. "DECL VW_MPARA_TYP P12_X" yields "12", because
                ' collection stops at the "_". A line with no digits there adds "".
                Dim lPointIndex As Integer = lSrcUnit.mStartLine.IndexOf(" P")
                If lPointIndex > 0 Then
                    Dim lPoint As String = ""
                    For li As Integer = lPointIndex + 2 To lSrcUnit.mStartLine.Length - 1
                        If lNumList.Contains(lSrcUnit.mStartLine(li)) = False Then
                            Exit For
                        Else
                            lPoint = lPoint & lSrcUnit.mStartLine(li)
                        End If
                    Next
                    lPointList.Add(lPoint)
                End If
            End If
        Next
        Return lPointList
    End Function

    Public Function getDatCoordList() As ArrayList
        Dim lNumList As String = "0123456789"
        ' Matches lines that start, after optional whitespace, with E6POS preceded by any number
        ' of "DECL ".
        Dim lRegEx As New System.Text.RegularExpressions.Regex("^\s*(DECL )*E6POS")
        Dim lPointList As ArrayList = New ArrayList
        For Each lSrcUnit As SrcUnit In mSrcUnit.mSrcUnits
            If lRegEx.IsMatch(lSrcUnit.mStartLine) Then
                Dim lPointIndex As Integer = lSrcUnit.mStartLine.IndexOf(" P")
                If lPointIndex > 0 Then
                    Dim lPoint As String = ""
                    For li As Integer = lPointIndex + 2 To lSrcUnit.mStartLine.Length - 1
                        If lNumList.Contains(lSrcUnit.mStartLine(li)) = False Then
                            Exit For
                        Else
                            lPoint = lPoint & lSrcUnit.mStartLine(li)
                        End If
                    Next
                    lPointList.Add(lPoint)
                End If
            End If
        Next
        Return lPointList
    End Function


    ''' <summary>
    ''' Returns String of the types in DAT File (p,c)
    ''' </summary>
    ''' <returns>p=parameter unitC=coord unit</returns>
    ''' <remarks></remarks>
    Public Function getDatTypeString() As String
        ' One letter per line in file order: coordinate, parameter, coordinate gives "cpc". The
        ' coordinate test wins if a line matches both.
        Dim lTypes As String = ""
        Dim lRegExCoord As New System.Text.RegularExpressions.Regex("^\s*(DECL )*E6POS")
        Dim lRegExPara As New System.Text.RegularExpressions.Regex("DECL VW_MPARA_TYP")
        For Each lSrcUnit As SrcUnit In mSrcUnit.mSrcUnits
            If lRegExCoord.IsMatch(lSrcUnit.mStartLine) Then
                lTypes = lTypes & "c"
            ElseIf lRegExPara.IsMatch(lSrcUnit.mStartLine) Then
                lTypes = lTypes & "p"
            End If
        Next
        Return lTypes
    End Function

    'LadeVariablen in DAT File neu von 1 beginnend hoch

    Public Function refreshDatLabels() As Boolean

        Dim lRegExParams As New System.Text.RegularExpressions.Regex("DECL VW_MPARA_TYP")
        Dim lRegExCoords As New System.Text.RegularExpressions.Regex("^\s*(DECL )*E6POS")
        ' Labels start counting at -1 and are incremented before use, so the first label is P0;
        ' with mIsUp they start at 0, so the first is P1. Parameters and coordinates are numbered
        ' independently.
        Dim lIndexCoord As Integer = -1
        Dim lIndexPara As Integer = -1

        If mIsUp Then
            lIndexCoord = 0
            lIndexPara = 0
        End If

        For Each lSrcUnit As SrcUnit In mSrcUnit.mSrcUnits
            If lRegExParams.IsMatch(lSrcUnit.mStartLine) Then
                lIndexPara = lIndexPara + 1
                Dim lRegExParamLabel As New System.Text.RegularExpressions.Regex("VW_MPARA_TYP P\d+")
                ' Replace rewrites every "VW_MPARA_TYP P<digits>" in the line to the new number.
                lSrcUnit.mStartLine = lRegExParamLabel.Replace(lSrcUnit.mStartLine, "VW_MPARA_TYP P" & lIndexPara)
            ElseIf lRegExCoords.IsMatch(lSrcUnit.mStartLine) Then
                lIndexCoord = lIndexCoord + 1
                Dim lRegExLabel As New System.Text.RegularExpressions.Regex("E6POS P\d+")
                lSrcUnit.mStartLine = lRegExLabel.Replace(lSrcUnit.mStartLine, "E6POS P" & lIndexCoord)
            End If
        Next
        ' The next free point is one past the last coordinate label: three coordinates give P0 to
        ' P2 and a next-free value of 3, or P1 to P3 and 4 when mIsUp; no coordinates give 0 or 1.
        lIndexCoord = lIndexCoord + 1
        setNextFreePoint(lIndexCoord.ToString)
        Return True
    End Function
    ''' <summary>
    ''' Rück,Verfahr,A1,A2...
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getParamLines() As List(Of String)
        Dim lParams As New List(Of String)
        Dim lRegExParams As New System.Text.RegularExpressions.Regex("DECL VW_MPARA_TYP")
        For Each lSrcUnit As SrcUnit In mSrcUnit.mSrcUnits
            If lRegExParams.IsMatch(lSrcUnit.mStartLine) Then
                Dim lIndex As Integer = lSrcUnit.mStartLine.IndexOf("{")

                ' Keeps the text from "{" onward; a "{" at position 0 or a missing "{" adds
                ' nothing.
                If lIndex > 0 Then
                    Dim lParamAsString As String = lSrcUnit.mStartLine.Substring(lIndex)

                    lParams.Add(lParamAsString)
                End If

            End If
        Next

        Return lParams
    End Function

    'Parameterwerte einlesen
    Public Overridable Function setDatParas(ByVal point1 As String, ByVal point2 As String, ByVal datParams As List(Of String)) As Boolean
        ' A 17-value list becomes 19 values. After both inserts, index 12 holds "Base=" and index
        ' 13 holds "0". The caller's list is changed.
        If datParams.Count = 17 Then
            datParams.Insert(12, "0")
            datParams.Insert(12, "Base=")
        End If

        Dim lParaSrcUnit As SrcUnit = getParaSrcUnitOfPoint(point1)
        ' The lookup throws before anything is written when the first point has no parameter line.
        If lParaSrcUnit Is Nothing Then
            Throw New Exception(MyLocals.DFParaNotFound & point1)
        End If
        Dim lParaUnit As New ParaUnit(lParaSrcUnit)
        lParaUnit.setParaValuesOfSrcUnit(datParams)

        ' The second point receives the same values. If its lookup throws, point1 has already been
        ' written.
        If point2 <> "-1" Then
            lParaSrcUnit = getParaSrcUnitOfPoint(point2)
            If lParaSrcUnit Is Nothing Then
                Throw New Exception(MyLocals.DFParaNotFound & point2)
            End If
            Dim lParaUnit2 As New ParaUnit(lParaSrcUnit)
            lParaUnit2.setParaValuesOfSrcUnit(datParams)
        End If
        Return True
    End Function

    Public Function removeDatSrcUnitsAt(ByVal point As Integer) As Boolean
        Dim lPoint As String = CStr(point)
        Try
            ' Throws if the coordinate is missing; the Catch below turns that into a message box
            ' and False.
            Dim lCoordSrcUnit As SrcUnit = getCoordSrcUnitOfPoint(CInt(lPoint))
            mSrcUnit.mSrcUnits.Remove(lCoordSrcUnit)

            Dim lParamRegEx As New Text.RegularExpressions.Regex("DECL VW_MPARA_TYP P" & lPoint)

            For Each lSrcUnit As SrcUnit In mSrcUnit.mSrcUnits

                If lParamRegEx.IsMatch(lSrcUnit.mStartLine) Then
                    ' Return follows Remove at once, because continuing the For Each after
                    ' changing the list would throw.
                    mSrcUnit.mSrcUnits.Remove(lSrcUnit)
                    Return True
                End If
            Next
        Catch lEx As System.Exception
            MsgBox(lEx.Message)
            Return False
        End Try
        ' False here means the coordinate line was removed but no parameter line matched.
        Return False
    End Function
    ''' <summary>
    ''' Löscht alle Koordinaten und Paramter aus der Srcunits
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub removeCoordSrcUnits()
        Dim lNewSrcUnits As List(Of SrcUnitBase) = New List(Of SrcUnitBase)
        Dim lRegEx As New System.Text.RegularExpressions.Regex("(VW_MPARA_TYP P|E6POS P)")
        For Each lSrcUnit As SrcUnit In mSrcUnit.mSrcUnits
            If Not lRegEx.IsMatch(lSrcUnit.mStartLine) Then
                lNewSrcUnits.Add(lSrcUnit)
            End If
        Next
        ' Builds and assigns a new list instead of removing in place, so the loop never changes
        ' the list it enumerates.
        mSrcUnit.mSrcUnits = lNewSrcUnits
    End Sub
    ''' <summary>
    ''' Gibt alle Srcunits mit einer Koordinate aus einem Dat File zurück
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>Wichtig für ButtonBlocks:BlockCoordinaten</remarks>
    Public Overridable Function getCoordSrcUnits() As ArrayList
        Dim lRegExDef As New System.Text.RegularExpressions.Regex("^\s*(DECL )*E6POS")
        Dim lRegExSpsPara As New System.Text.RegularExpressions.Regex("DECL VW_(M|S)PARA_TYP")
        ' A three-state walk: lSpsFlag expects a new group, lIsHP follows a first coordinate, and
        ' lisZP follows a parameter. For example, "c c p c p p" marks HP, then ZP, then a plain
        ' coordinate.
        Dim lSpsFlag As Boolean = True
        Dim lIsHP As Boolean = False
        Dim lisZP As Boolean = False

        Dim lCoordSrcUnits As ArrayList = New ArrayList
        For Each lSrcUnit As SrcUnit In mSrcUnit.mSrcUnits
            If lRegExSpsPara.IsMatch(lSrcUnit.mStartLine) Then
                ' Parameter lines containing "_BD" do not affect the state.
                If lSrcUnit.mStartLine.Contains("_BD") Then Continue For
                If lSpsFlag Then
                    lSpsFlag = False
                    lIsHP = False
                    lisZP = True
                Else
                    If lIsHP Then
                        ' A parameter line directly after an HP coordinate, such as "c p", is
                        ' rejected.
                        Throw New Exception(MyLocals.DFParaorZp)
                    End If
                    If lisZP Then
                        lSpsFlag = True
                        lIsHP = False
                        lisZP = False
                    End If
                End If
            End If
            ' Every coordinate line is returned. Its flags are set according to the state: the
            ' first coordinate of a group gets mIsHP, the next gets mIsZP, and a coordinate after
            ' a parameter has both cleared.
            If lRegExDef.IsMatch(lSrcUnit.mStartLine) Then
                If lSpsFlag Then
                    lSrcUnit.mSpsFlags.mIsHP = True
                    lisZP = False
                    lSpsFlag = False
                    lIsHP = True
                ElseIf lIsHP Then
                    lSrcUnit.mSpsFlags.mIsZP = True
                    lisZP = False
                    lSpsFlag = True
                    lIsHP = False
                ElseIf lisZP Then
                    lSrcUnit.mSpsFlags.mIsHP = False
                    lSrcUnit.mSpsFlags.mIsZP = False
                    lisZP = False
                    lSpsFlag = True
                    lIsHP = False
                End If
                lCoordSrcUnits.Add(lSrcUnit)
            End If
        Next
        Return lCoordSrcUnits
    End Function
    'Koordinatenzeile aus dem Datfile lesen 
    Public Overridable Function getCoordSrcUnitOfPoint(ByVal aPoint As Integer) As SrcUnit
        ' The "\s*=" after the number stops P1 from matching P12, and the first match is returned.
        Dim lRegEx As New System.Text.RegularExpressions.Regex("^\s*(DECL )*E6POS P" & aPoint & "\s*=")

        For Each lCurrentSrcUnit As SrcUnitBase In mSrcUnit.mSrcUnits
            If lRegEx.IsMatch(lCurrentSrcUnit.mStartLine) Then
                Return CType(lCurrentSrcUnit, SrcUnit)
            End If
        Next
        Throw New Exception(String.Format(MyLocals.DFNoCoord, aPoint))
    End Function
    'Parameter zeile aus dem Datfile lesen 
    Public Overridable Function getParaSrcUnitOfPoint(ByVal aPoint As String) As SrcUnit
        ' The trailing "_" bounds the number so that P1 does not match "P12_". Both MPARA and
        ' SPARA lines match; Nothing means not found.
        Dim lRegEx As New System.Text.RegularExpressions.Regex("PARA_TYP P" & aPoint & "_")

        For Each lCurrentSrcUnit As SrcUnitBase In mSrcUnit.mSrcUnits
            If lRegEx.IsMatch(lCurrentSrcUnit.mStartLine) Then
                Return CType(lCurrentSrcUnit, SrcUnit)
            End If
        Next
        Return Nothing
    End Function
    Public Function calValues() As Boolean
        Dim lRegEx As New System.Text.RegularExpressions.Regex("^\s*(DECL )*E6POS")
        For Each lSrcUnit As SrcUnitBase In mSrcUnit.mSrcUnits
            If lRegEx.IsMatch(lSrcUnit.mStartLine) Then
                ' Each coordinate line is wrapped in a CoordUnit, whose CalValues does the work on
                ' that unit.
                Dim lCoordUnit As New CoordUnit(lSrcUnit)
                lCoordUnit.CalValues()
            End If
        Next
    End Function
#End Region
#Region "SaveLoad"

    Overloads Public Sub save()
        Dim lContent As New ArrayList
        For Each lVakeSrcUnit As SrcUnit In mSrcUnit.mSrcUnits
            lContent.AddRange(lVakeSrcUnit.GetLines(0))
        Next
        ' Overwrites the loaded file (append is False) using the system's default ANSI code page.
        Dim sw As New IO.StreamWriter(mdatFilenameLong, False, System.Text.Encoding.Default)
        For Each lLine As String In lContent
            sw.WriteLine(lLine)
        Next
        sw.Close()
    End Sub

    Overloads Public Sub SaveAsDatFile(ByVal aFileName As String)

        ' Renaming happens on the result of copySrcUnit, and that result is what gets written.
        Dim lcopySrcUnit As SrcUnit = CType(mSrcUnit.copySrcUnit(), SrcUnit)
        Dim lNewName As String = ""

        ' The .dat beside aFileName, in the case it has: "C:\Prog\Weld1.src" gives
        ' "C:\Prog\Weld1.dat", whose DEFDAT line takes the name Weld1.
        lNewName = System.IO.Path.ChangeExtension(aFileName, ".dat")

        setNewDefName(lcopySrcUnit, lNewName)
        Dim lContent As New ArrayList
        For Each lVakeSrcUnit As SrcUnit In lcopySrcUnit.mSrcUnits
            lContent.AddRange(lVakeSrcUnit.GetLines(0))
        Next
        Dim sw As New IO.StreamWriter(lNewName, False, System.Text.Encoding.Default)
        For Each lLine As String In lContent
            sw.WriteLine(lLine)
        Next
        sw.Close()
    End Sub

    Public Sub setNewDefName(ByVal bSrcUnit As SrcUnit, ByVal aFilename As String)
        Dim lRegEx As New Text.RegularExpressions.Regex("DEFDAT ")
        Dim lNameOnly As String = System.IO.Path.GetFileNameWithoutExtension(aFilename)

        Dim lFound As Boolean = False
        For Each lSrcUnit As SrcUnit In bSrcUnit.mSrcUnits
            If lFound = False Then
                If lRegEx.IsMatch(lSrcUnit.mStartLine) Then
                    lFound = True
                    ' Expects the line to start with "DEFDAT ". The old name, after any further
                    ' spaces, runs to the first "(" or space, or to the line end, so "DEFDAT OLD()"
                    ' becomes "DEFDAT NEW()".
                    Dim lName As String = lSrcUnit.mStartLine.Substring("DEFDAT ".Length).TrimStart()
                    Dim lOldNameIndex As Integer = lName.IndexOfAny(New Char() {"("c, " "c})
                    If lOldNameIndex <> -1 Then lName = lName.Substring(0, lOldNameIndex)
                    ' Replace swaps every occurrence of the old name in that line, so "DEFDAT OLD
                    ' PUBLIC" becomes "DEFDAT NEW PUBLIC".
                    lSrcUnit.mStartLine = (lSrcUnit.mStartLine.Replace(lName, lNameOnly))
                    Exit For
                End If
            End If
        Next
    End Sub

#End Region


End Class
