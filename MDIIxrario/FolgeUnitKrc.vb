' Gives list, classification and lookup access to the child units of a SrcUnitKrc. Every child
' whose line does not start with "&" counts as a motion row. Motion instructions are found through
' a shared keyword regex, and point names are gathered from them, including the inner steps of
' spline blocks. View row numbers are mapped to child units through each child's mViewRowNum. The
' constructor keeps only the source unit.
Imports System.Text.RegularExpressions

Public Class FolgeUnitKrc
  Public mSrcUnit As SrcUnitKrc
  ''' <summary>
  ''' An empty pattern matches every string, so isVisible returns True for any row.
  ''' </summary>
  Private rxIsVisible As Regex = New Regex("")
  ''' <summary>
  ''' Each keyword needs a word boundary before it but not after, so SPL also matches inside SPLINE.
  ''' Matching is case-sensitive.
  ''' </summary>
  Public Shared mrxBewegung As Regex = New Regex("\bPTP|\bLIN|\bCIRC|\bKLIN|\bKCIRC|\bSPLINE|\bSPL|\bSLIN|\bSCIRC")
  Private mrxFold As Regex = New Regex(";\s*FOLD")

  Public Sub New(ByVal aSrcUnit As SrcUnitKrc, ByVal aMainForm As MainFormExt, ByVal aKrcType As Globals.ArchivTypes)
    mSrcUnit = aSrcUnit
  End Sub

  Public Function getMovSrcUnits() As System.Collections.ArrayList
    Dim collection As System.Collections.ArrayList

    collection = New System.Collections.ArrayList
    For Each aSrcUnit As SrcUnitKrc In mSrcUnit.mSrcUnits
      ' Rows beginning with "&" are skipped; all other rows are kept.
      If Not aSrcUnit.mStartLine.StartsWith("&") Then
        collection.Add(aSrcUnit)
      End If
    Next
    Return collection
  End Function

  Public Function isVisible(ByVal aRow As String) As Boolean
    If rxIsVisible.IsMatch(aRow) Then
      isVisible = True
    Else
      isVisible = False
    End If
  End Function

  Public Function isMov(ByVal aRow As String) As Boolean
    If Not aRow.StartsWith("&") Then
      isMov = True
    Else
      isMov = False
    End If

  End Function

  Public Shared Function isBewegung(ByVal aRow As String) As Boolean
    If mrxBewegung.IsMatch(aRow) Then
      isBewegung = True
    Else
      isBewegung = False
    End If
  End Function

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

  Public Function getBewegungen() As System.Collections.ArrayList
    Dim retCollection As System.Collections.ArrayList

    retCollection = New System.Collections.ArrayList()
    For Each aSrcUnit As SrcUnitKrc In mSrcUnit.mSrcUnits
      If isBewegung(aSrcUnit.mStartLine) Then
        retCollection.Add(aSrcUnit)
      End If
    Next
    Return retCollection
  End Function

  Public Function getPointnames() As System.Collections.ArrayList
    Dim bewCollection As System.Collections.ArrayList
    Dim pointCollection As System.Collections.ArrayList
    Dim aMovUnit As MovUnitKrc
    Dim p1 As String
    Dim p2 As String

    pointCollection = New ArrayList()
    bewCollection = getBewegungen()
    For Each aSrcUnit As SrcUnitKrc In bewCollection
      aMovUnit = New MovUnitKrc(aSrcUnit, Nothing)
      p1 = ""
      p2 = ""
      ' Units whose mMovType is 3 contribute no points of their own. Instead, each inner SPL, SLIN
      ' or SCIRC child (trailing space needed) adds its points.
      If aMovUnit.mMovType = 3 Then
        Dim rxSpline As New Regex("SPL |SLIN |SCIRC ")
        For Each asrcSpl As SrcUnitKrc In aSrcUnit.mSrcUnits
          If rxSpline.IsMatch(asrcSpl.mStartLine) Then
            aMovUnit = New MovUnitKrc(asrcSpl, Nothing)
            ' The returned point is added first, and the value filled into p1 follows only when it
            ' is not empty.
            p2 = aMovUnit.getPoints(p1)
            pointCollection.Add(p2)
            If p1 <> "" Then
              pointCollection.Add(p1)
            End If
          End If
        Next
      Else
        p2 = aMovUnit.getPoints(p1)
        pointCollection.Add(p2)
        If p1 <> "" Then
          pointCollection.Add(p1)
        End If
      End If
    Next
    Return pointCollection
  End Function

  'Rückgabe der letzten Bewegung vor Rownum, der der rownum gehört
  Public Function getlastMov(ByVal rowNum As Integer) As SrcUnitKrc
    ' Walks the top-level units and stops at the first whose mViewRowNum is at least rowNum,
    ' including that unit. For a SPLINE block, the last inner SPL, SLIN or SCIRC step stands in
    ' for the block. Gives Nothing if no motion came before the stop, and the last motion overall
    ' if rowNum lies past every unit.
    Dim rxSpl As New Regex("\bSPL|\bSLIN|\bSCIRC")
    Dim rxSplRep As New Regex("\bSPLINE")
    Dim lastMov As SrcUnitKrc = Nothing

    For Each aUnit As SrcUnitKrc In mSrcUnit.mSrcUnits
      If mrxBewegung.IsMatch(aUnit.mStartLine) Then
        If rxSplRep.IsMatch(aUnit.mStartLine) Then
          For Each sUnit As SrcUnitKrc In aUnit.mSrcUnits
            If rxSpl.IsMatch(sUnit.mStartLine) Then
              lastMov = sUnit
            End If
          Next
        Else
          lastMov = aUnit
        End If
      End If
      If rowNum <= aUnit.mViewRowNum Then
        Return lastMov
      End If
    Next
    Return lastMov
  End Function

  Public Function getUnitIndex(ByVal rowNum As Integer) As Integer
    ' Returns the 0-based index of the first unit with mViewRowNum >= rowNum, or Count when there
    ' is none. Example: view rows 3, 7, 12 and rowNum 5 give 1.
    Dim i As Integer = 0
    For Each aUnit As SrcUnitKrc In mSrcUnit.mSrcUnits
      If rowNum <= aUnit.mViewRowNum Then
        Return i
      End If
      i += 1
    Next
    Return i
  End Function

  Public Function getSrcUnitAt(ByVal rowNum As Integer) As SrcUnitKrc
    Dim aSrcUnit As SrcUnitKrc = Nothing
    ' getViewUnit fills the unit through its ByRef argument; it stays Nothing unless filled.
    mSrcUnit.getViewUnit(rowNum, aSrcUnit)
    Return aSrcUnit
  End Function

  Public Function removeMovSrcUnitAt(ByVal pos As Integer) As Boolean
    Dim tmpSrcUnit As SrcUnitKrc

    ' pos here is a view row number, not a motion index as in FolgeUnit. The result is True either
    ' way.
    tmpSrcUnit = getSrcUnitAt(pos)
    mSrcUnit.mSrcUnits.Remove(tmpSrcUnit)
    Return True
  End Function


End Class
