' Classifies the child units of one source unit by matching their start lines against regex
' patterns, with a larger set of keywords for archive type KRC2005 and later. Motion units can be
' listed, counted, fetched by index and removed, and fold units can be collected. A trigger block
' inside the unit holds numbered SPS_TRIG entries, which can be cleared, replaced or extended with
' a new CASE and fold pair. getPointList numbers the points of each motion and builds a parameter
' string per point, keeping the two result lists aligned.
Imports System.Text.RegularExpressions
Public Class FolgeUnit
  Public mSrcUnit As SrcUnit
  Public mrxMov As Regex = Nothing
  Private mrxBewegung As Regex = Nothing
  Private mrxFold As Regex = New Regex(";\s*FOLD")
  Private mMainForm As MainFormExt
  Private mArchivType As Globals.ArchivTypes
  ''' <summary>
  ''' Each alternative is anchored at the start of the text and may follow fold markers and a line
  ''' number. Besides motions it accepts labels, GOTO LABEL, lines framed by "--" and "WARTE AUF
  ''' FOLGENSTART". VEXPERT has no anchor, so it matches anywhere in the line.
  ''' </summary>
  Private mMovRegString As String = "^\s*(;\s*FOLD)*\d*\s*PTP|^\s*(;\s*FOLD)*\d*\s*LIN|^\s*(;\s*FOLD)*\d*\s*CIR|^\s*(;\s*FOLD)*\d*\s*KLIN|^\s*(;\s*FOLD)*\d*\s*KCIR|^\s*(;\s*FOLD)*\s*LABEL|^\s*(;\s*FOLD)*\s*GOTO LABEL|^\s*(;\s*FOLD)*\s*--.+--|^\s*(;\s*FOLD)*\s*WARTE AUF FOLGENSTART|VEXPERT"
  ''' <summary>
  ''' Same as the older set, plus KPTP and the spline keywords. Several of these need a trailing
  ''' space, and SPL, SLIN and SCIRC may follow dots.
  ''' </summary>
  Private mMovRegString85 As String = "^\s*(;\s*FOLD)*\d*\s*PTP|^\s*(;\s*FOLD)*\d*\s*LIN|^\s*(;\s*FOLD)*\d*\s*CIR|^\s*(;\s*FOLD)*\d*\s*KPTP|^\s*(;\s*FOLD)*\d*\s*KLIN|^\s*(;\s*FOLD)*\d*\s*KCIR|^\s*(;\s*FOLD)*\s*LABEL|^\s*(;\s*FOLD)*\s*GOTO LABEL|^\s*(;\s*FOLD)*\s*--.+--|^\s*(;\s*FOLD)*\s*WARTE AUF FOLGENSTART|VEXPERT|^\s*(;\s*FOLD)*\d*\s*SPTP |^\s*(;\s*FOLD)*\d*\s*SPLINE |^\s*(;\s*FOLD)*\d*\s*\.*\s*SPL |^\s*(;\s*FOLD)*\d*\s*\.*\s*SLIN |^\s*(;\s*FOLD)*\d*\s*\.*\s*SCIR |^\s*(;\s*FOLD)*\d*\s*ENDSPL "
  ''' <summary>
  ''' Only real motion instructions; labels, jumps and separator lines are left out.
  ''' </summary>
  Private mBewegungRegString As String = "^\s*(;\s*FOLD)*\d*\s*PTP|^\s*(;\s*FOLD)*\d*\s*LIN|^\s*(;\s*FOLD)*\d*\s*CIR|^\s*(;\s*FOLD)*\d*\s*KLIN|^\s*(;\s*FOLD)*\d*\s*KCIR"
  Private mBewegungRegString85 As String = "^\s*(;\s*FOLD)*\d*\s*PTP|^\s*(;\s*FOLD)*\d*\s*LIN|^\s*(;\s*FOLD)*\d*\s*CIR|^\s*(;\s*FOLD)*\d*\s*KPTP|^\s*(;\s*FOLD)*\d*\s*KLIN|^\s*(;\s*FOLD)*\d*\s*KCIR|^\s*(;\s*FOLD)*\d*\s*SPTP |^\s*(;\s*FOLD)*\d*\s*\.*\s*SPL |^\s*(;\s*FOLD)*\d*\s*\.*\s*SLIN |^\s*(;\s*FOLD)*\d*\s*\.*\s*SCIR |^\s*(;\s*FOLD)*\d*\s*ENDSPL "
  Public mIsUp As Boolean = False

  Public Sub New(ByVal aSrcUnit As SrcUnit, ByVal aMainForm As MainFormExt, ByVal aKrcType As Globals.ArchivTypes)
    mSrcUnit = aSrcUnit
    mMainForm = aMainForm
    mArchivType = aKrcType
    ' Relies on the enum order: KRC2005 and every later value get the extended patterns.
    If mArchivType >= Globals.ArchivTypes.KRC2005 Then
      mrxMov = New Regex(mMovRegString85)
      mrxBewegung = New Regex(mBewegungRegString85)
    Else
      mrxMov = New Regex(mMovRegString)
      mrxBewegung = New Regex(mBewegungRegString)
    End If
    ' With no source unit, mIsUp stays False, but the other methods still read mSrcUnit.mSrcUnits.
    If Not aSrcUnit Is Nothing Then
      If Globals.getFileType(aSrcUnit.mStartLine) = FileTypes.fileTypeUp Then
        mIsUp = True
      Else
        mIsUp = False
      End If
    End If
  End Sub

  ''' <summary>
  ''' Start lines are upper-cased before matching, so keyword case does not matter here, and results
  ''' keep source order.
  ''' </summary>
  Public Function getMovSrcUnits() As List(Of SrcUnitBase)
    Dim collection As List(Of SrcUnitBase)

    collection = New List(Of SrcUnitBase)
    For Each aSrcUnit As SrcUnit In mSrcUnit.mSrcUnits
      If mrxMov.IsMatch(aSrcUnit.mStartLine.ToUpper) Then
        collection.Add(aSrcUnit)
      End If
    Next
    Return collection
  End Function

  Public Function isMov(ByVal aRow As String) As Boolean
    If mrxMov.IsMatch(aRow.ToUpper) Then
      isMov = True
    Else
      isMov = False
    End If

  End Function

  Public Function isBewegung(ByVal aRow As String) As Boolean
    If mrxBewegung.IsMatch(aRow.ToUpper) Then
      isBewegung = True
    Else
      isBewegung = False
    End If
  End Function

  ''' <summary>
  ''' Case-sensitive and unanchored, so a ";FOLD" anywhere in the start line counts.
  ''' </summary>
  Public Function getFoldSrcUnits() As System.Collections.ArrayList
    Dim collection As System.Collections.ArrayList

    collection = New System.Collections.ArrayList
    For Each aSrcUnit As SrcUnit In mSrcUnit.mSrcUnits
      If mrxFold.IsMatch(aSrcUnit.mStartLine) Then
        collection.Add(aSrcUnit)
      End If
    Next
    Return collection
  End Function

  ''' <summary>
  ''' The counter starts at -1, so the first motion found gets index 0. For example, pos = 2 returns
  ''' the third matching unit. A negative or too large pos gives Nothing. Unlike isBewegung, the
  ''' start line is not upper-cased.
  ''' </summary>
  Public Function getBewegungAt(ByVal pos As Integer) As SrcUnit
    Dim i As Integer
    i = -1

    For Each aSrcUnit As SrcUnit In mSrcUnit.mSrcUnits
      If mrxBewegung.IsMatch(aSrcUnit.mStartLine) Then
        i = i + 1
        If i = pos Then
          Return aSrcUnit
        End If
      End If
    Next
    Return Nothing
  End Function

  ''' <summary>
  ''' Index 0 is the first unit matched by the wider mrxMov set, so these indices run from 0 to
  ''' getMovSrcUnitCount() - 1.
  ''' </summary>
  Public Function getMovSrcUnitAt(ByVal pos As Integer) As SrcUnit
    Dim i As Integer
    Dim aSrcUnit As SrcUnit

    i = -1
    For Each aSrcUnit In mSrcUnit.mSrcUnits
      If mrxMov.IsMatch(aSrcUnit.mStartLine.ToUpper) Then
        i = i + 1
        If i = pos Then
          Return aSrcUnit
        End If
      End If
    Next
    Return Nothing
  End Function

  ''' <summary>
  ''' Only the children of each SPS_TRIGn entry are removed; the entry lines stay in the trigger
  ''' unit. Returns False when no trigger unit exists.
  ''' </summary>
  Public Function clearSpsTrigCalls() As Boolean
    Dim rxSpsTrig As Regex

    Dim trigSrcUnit As SrcUnit = getTrigUnit()
    If Not trigSrcUnit Is Nothing Then
      rxSpsTrig = New Regex("SPS_TRIG\d+")
      For Each aSrcUnit As SrcUnit In trigSrcUnit.mSrcUnits
        If rxSpsTrig.IsMatch(aSrcUnit.mStartLine) Then
          aSrcUnit.mSrcUnits.Clear()
        End If
      Next
      Return True
    Else
      Return False
    End If
  End Function

  ''' <summary>
  ''' The first top-level fold matching ";%{H}" or "UP Anfang" is skipped and the second is
  ''' returned. Gives Nothing if fewer than two exist.
  ''' </summary>
  Public Function getTrigUnit() As SrcUnit
    Dim rx As Regex
    Dim counter As Integer

    counter = 0
    rx = New Regex(";\s*FOLD (;%{H}|UP Anfang)")
    For Each aSrcUnit As SrcUnit In mSrcUnit.mSrcUnits
      If rx.IsMatch(aSrcUnit.mStartLine) Then
        counter += 1
        If counter = 2 Then
          Return aSrcUnit
        End If
      End If
    Next
    Return Nothing
  End Function

  Private Function getSpsTrigSrcUnit(ByVal spsTrigCall As String) As SrcUnit
    Dim rx As Regex
    Dim trigUnit As SrcUnit

    ' The call text is used as the pattern, unanchored, so the first child whose start line
    ' contains it is chosen.
    rx = New Regex(spsTrigCall)
    trigUnit = getTrigUnit()
    If trigUnit Is Nothing Then
      Return Nothing
    End If
    For Each aSrcUnit As SrcUnit In trigUnit.mSrcUnits
      If rx.IsMatch(aSrcUnit.mStartLine) Then
        Return aSrcUnit
      End If
    Next
    Return Nothing
  End Function

  ''' <summary>
  ''' An empty list returns True with nothing changed. Otherwise the list object itself becomes the
  ''' entry's children, replacing the old ones. Returns False when no SPS_TRIG block with that
  ''' number is found.
  ''' </summary>
  Public Function setSpsTrigRows(ByVal spsCallCounter As Integer, ByVal trigRows As List(Of SrcUnitBase)) As Boolean
    Dim spsTrigCall As String
    Dim spsTrigUnit As SrcUnit

    If trigRows.Count = 0 Then
      Return True
    End If
    spsTrigCall = "SPS_TRIG" & spsCallCounter
    spsTrigUnit = getSpsTrigSrcUnit(spsTrigCall)
    If spsTrigUnit Is Nothing Then
      Return False
    End If
    spsTrigUnit.mSrcUnits = trigRows
    Return True
  End Function

  Public Function removeMovSrcUnitAt(ByVal pos As Integer) As Boolean
    Dim tmpSrcUnit As SrcUnit

    ' Returns True even when no unit exists at pos.
    tmpSrcUnit = getMovSrcUnitAt(pos)
    mSrcUnit.mSrcUnits.Remove(tmpSrcUnit)
    Return True
  End Function

  Public Function getMovSrcUnitCount() As Integer
    Dim count As Integer
    Dim aSrcUnit As SrcUnit

    count = 0
    For Each aSrcUnit In mSrcUnit.mSrcUnits
      If mrxMov.IsMatch(aSrcUnit.mStartLine.ToUpper) Then
        count = count + 1
      End If
    Next
    Return count
  End Function

  ''' <summary>
  ''' aNum receives the number of SPS_TRIG lines, and the return value is the 1-based position of
  ''' the last one. That equals the 0-based index just after it. Example: for children A, SPS_TRIG1,
  ''' B, SPS_TRIG2, C, the result is 4 and aNum is 2. With no matches, 0 is returned, so inserts go
  ''' to the front.
  ''' </summary>
  Public Function getLastCase(ByRef aNum As Integer, Optional ByRef aTrigSrcUnit As SrcUnit = Nothing) As Integer
    Dim rx As Regex
    Dim runningIndex As Integer
    Dim lastCaseIndex As Integer

    aTrigSrcUnit = getTrigUnit()
    rx = New Regex("SPS_TRIG\d+")
    runningIndex = 0
    aNum = 0
    lastCaseIndex = 0
    If aTrigSrcUnit Is Nothing Then
      Return lastCaseIndex
    End If
    For Each aSrcUnit As SrcUnit In aTrigSrcUnit.mSrcUnits
      runningIndex += 1
      If rx.IsMatch(aSrcUnit.mStartLine) Then
        aNum += 1
        lastCaseIndex = runningIndex
      End If
    Next
    Return lastCaseIndex
  End Function

  Public Function getDefaultTrigLines(ByVal aNum As Integer) As List(Of SrcUnitBase)
    Dim defaultLines As List(Of SrcUnitBase)
    Dim aSrcUnit As SrcUnit

    defaultLines = New List(Of SrcUnitBase)
    ' For aNum = 3 this gives "CASE 3" and a fold "SPS_TRIG3{H}" with its own ENDFOLD line.
    aSrcUnit = New SrcUnit("      CASE " & aNum)
    defaultLines.Add(aSrcUnit)
    aSrcUnit = New SrcUnit("         ;FOLD SPS_TRIG" & aNum & "{H}")
    aSrcUnit.mEndLine = "         ;ENDFOLD"
    defaultLines.Add(aSrcUnit)
    Return defaultLines
  End Function

  Public Sub createNewSpsTrig()
    Dim aNum As Integer
    Dim trigSrcUnit As SrcUnit = Nothing
    Dim pos As Integer
    Dim defaultLines As List(Of SrcUnitBase)

    ' The new number is count + 1, which assumes the existing entries run from 1 without gaps. The
    ' pair is inserted right after the last SPS_TRIG line.
    pos = getLastCase(aNum, trigSrcUnit)
    If trigSrcUnit Is Nothing Then
      Return
    End If
    defaultLines = getDefaultTrigLines(aNum + 1)
    trigSrcUnit.mSrcUnits.InsertRange(pos, defaultLines)
  End Sub

  Private Function createParaString(ByVal paraList As List(Of String)) As String
    Dim paraString As String

    paraString = "{TOOL_NO "
    ' A 17-item list gets "0" and then "Base=" inserted at 12, giving 19 items where index 13
    ' holds "0", so BASE_NO becomes 0. This changes the caller's list. Any count other than 17 or
    ' 19 leaves only "{TOOL_NO ".
    If paraList.Count = 17 Then
      paraList.Insert(12, "0")
      paraList.Insert(12, "Base=")
    End If
    If paraList.Count = 19 Then
      paraString = paraString & paraList(11)
      paraString = paraString & ",BASE_NO " & paraList(13)
      paraString = paraString & ",VB " & paraList(2)
      paraString = paraString & ",VE " & paraList(5)
      paraString = paraString & ",ACC " & paraList(8)
      paraString = paraString & ",TRG_TIME " & paraList(15)
      paraString = paraString & ",MOVE_TYPE " & paraList(18) & "}"
    End If
    Return paraString
  End Function

  Public Function getPointList(ByRef paraList As System.Collections.ArrayList) As List(Of Globals.MovPoints)
    Dim aMovUnit As MovUnit
    Dim movCollection As List(Of Globals.MovPoints)
    Dim aMovPoints As Globals.MovPoints
    Dim movRow As String
    Dim pointsSoll As Integer
    Dim paraString As String
    Dim paraCollection As List(Of String)

    movCollection = New List(Of Globals.MovPoints)
    ' Numbering starts at 0, or at 1 for Up files. Each motion takes one number, or two when
    ' getPoints reports a second point (any value other than "-1"). Example, not Up: PTP gets
    ' p1soll 0 and p2soll -1; a following CIR with two points gets 1 and 2.
    pointsSoll = -1
    If mIsUp Then
      pointsSoll = 0
    End If
    For Each aSrcUnit As SrcUnit In mSrcUnit.mSrcUnits
      ' Matched against the raw start line, without upper-casing.
      If mrxBewegung.IsMatch(aSrcUnit.mStartLine) Then
        aMovUnit = Globals.createMovUnit(aSrcUnit, mMainForm, mArchivType)
        movRow = aMovUnit.getShortMovRow
        ' The same variable is reused for every motion, so both points are cleared to keep values
        ' from the previous one out.
        aMovPoints.p1 = ""
        aMovPoints.p2 = ""
        aMovPoints.p1 = aMovUnit.getPoints(aMovPoints.p2)
        pointsSoll += 1
        aMovPoints.p1soll = pointsSoll.ToString
        If aMovPoints.p2 = "-1" Then
          aMovPoints.p2soll = "-1"
        Else
          pointsSoll += 1
          aMovPoints.p2soll = pointsSoll.ToString
        End If
        movCollection.Add(aMovPoints)
        paraCollection = aMovUnit.parseMovValues(movRow)
        paraString = createParaString(paraCollection)
        paraList.Add(paraString)
        ' A second copy is added for a two-point motion, so paraList has exactly one entry per
        ' numbered point.
        If aMovPoints.p2 <> "-1" Then
          paraList.Add(paraString)
        End If
      End If
    Next
    Return movCollection
  End Function


  Public Function getFirstFoldIndex() As Integer
    Dim i As Integer

    ' When no fold exists, the loop runs out and i ends at Count; an empty list gives 0.
    For i = 0 To mSrcUnit.mSrcUnits.Count - 1
      If mrxFold.IsMatch(CType(mSrcUnit.mSrcUnits(i), SrcUnit).mStartLine) Then
        Exit For
      End If
    Next
    Return i
  End Function

End Class
