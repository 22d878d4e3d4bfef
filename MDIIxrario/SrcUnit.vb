' Parses a line-based source file into a tree in which each ;FOLD ... ;ENDFOLD block becomes a
' nested SrcUnit holding its inner lines, and writes the tree back out with indentation. Loading
' makes one flat leaf unit per line, createSrcUnits regroups those leaves using a stack of open
' folds, and GetLines walks the tree depth-first to rebuild the text that SaveMe writes.
Option Explicit On
Option Strict On
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions


Public Class SrcUnit
  Inherits SrcUnitBase

  Public mParas As New List(Of String)
  Public mTrigRows As New List(Of SrcUnitBase)
  Public mTrigRows2 As New List(Of SrcUnitBase)
  Public mSpsFlags As SpsFlags
  Public mSpsType As SpsUnit.SpsTypes = CType(-1, SpsUnit.SpsTypes)
  Public mRowNum As Integer = -1
  Public mUserParaRow As String
  Public mHasAnaDelay As Boolean = False

  ''' <summary>
  ''' Creates a leaf unit for one line; its empty end line marks it as not being a fold block, which
  ''' GetLines relies on.
  ''' </summary>
  Public Sub New(ByVal aRow As String)
    mStartLine = aRow
    mEndLine = ""
  End Sub

  ''' <summary>
  ''' The steps must run in this order: loading gives flat one-line units, createSrcUnits nests
  ''' them, and the version scan then sees only top-level units, so a version parameter inside a
  ''' fold is not found.
  ''' </summary>
  Public Sub New(ByVal aRow As String, ByVal aFilename As String)

    Me.mStartLine = aRow
    loadFileParts(aFilename)
    Me.createSrcUnits()
    getFileVersion()
  End Sub

  ''' <summary>
  ''' Takes the text after "=" in the first top-level line starting with the version parameter and
  ''' maps its leading digits to an archive type, e.g. " 8.3.1" gives VKRC83 and any other 8 version
  ''' beyond 8.1 and 8.2 gives VKRC85. Each non-matching line met before that sets None, so without
  ''' a match the type ends as None.
  ''' </summary>
  Private Sub getFileVersion()
    Dim searchStr As String = "&PARAM TPVW_VERSION"
    For Each su As SrcUnit In mSrcUnits
      If su.mStartLine.StartsWith(searchStr) = True Then
        Dim i As Integer = su.mStartLine.IndexOf("=")
        If i > 0 Then
          Me.mTPVW_Version = su.mStartLine.Substring(i + 1).Trim
          If Me.mTPVW_Version.Trim.StartsWith("5") Then
            Me.mArchivType = MDIIxrario.Globals.ArchivTypes.VKRC5
          ElseIf Me.mTPVW_Version.Trim.StartsWith("8") Then
            If Me.mTPVW_Version.Trim.StartsWith("8.1") Then
              Me.mArchivType = MDIIxrario.Globals.ArchivTypes.VKRC8
            ElseIf Me.mTPVW_Version.Trim.StartsWith("8.2") Then
              Me.mArchivType = MDIIxrario.Globals.ArchivTypes.VKRC8
            ElseIf Me.mTPVW_Version.Trim.StartsWith("8.3") Then
              Me.mArchivType = MDIIxrario.Globals.ArchivTypes.VKRC83
            ElseIf Me.mTPVW_Version.Trim.StartsWith("8.5") Then
              Me.mArchivType = MDIIxrario.Globals.ArchivTypes.VKRC85
            ElseIf Me.mTPVW_Version.Trim.StartsWith("8.6") Then
              Me.mArchivType = MDIIxrario.Globals.ArchivTypes.VKRC85
            Else
              Me.mArchivType = MDIIxrario.Globals.ArchivTypes.VKRC85
            End If
          ElseIf Me.mTPVW_Version.Trim.StartsWith("3") Then
            If Me.mTPVW_Version.Trim.StartsWith("3.4") Then
              Me.mArchivType = MDIIxrario.Globals.ArchivTypes.VKRC34
            Else
              Me.mArchivType = MDIIxrario.Globals.ArchivTypes.VKRC3
            End If
          End If
          Exit For
        End If
      Else
        Me.mArchivType = MDIIxrario.Globals.ArchivTypes.None
      End If
    Next
  End Sub

  ''' <summary>
  ''' Replaces mSrcUnits with one leaf unit per line, read with the system default encoding. Always
  ''' returns True.
  ''' </summary>
  Private Function loadFileParts(ByVal aFilename As String) As Boolean
    Dim fStream As New FileStream(aFilename, FileMode.Open, FileAccess.Read)
    Dim fReader As New StreamReader(fStream, Encoding.Default)
    Dim tmp As String
    Dim su As SrcUnit
    Me.mSrcUnits.Clear()

    While (fReader.Peek <> -1)
      tmp = fReader.ReadLine
      su = New SrcUnit(tmp)
      Me.mSrcUnits.Add(su)
    End While
    fReader.Close()
    fStream.Close()
    Return True
  End Function

  Public Overrides Sub createSrcUnits()
    'Function: Kapselt alle Zeilen zwischen Foldup & FoldEnd in eine Source Unit
    Dim regStart As New Regex("^\s*;\s*FOLD")
    Dim regEnd As New Regex("^\s*;\s*ENDFOLD")
    Dim foldstack As New Stack
    Dim newSU As Boolean = False

    Dim endSU As SrcUnit = Nothing
    Dim actSU As SrcUnit = New SrcUnit(Me.mStartLine)
    actSU.mEndLine = Me.mEndLine

    For Each su As SrcUnit In Me.mSrcUnits
      su.mStartLine = makeFoldUp(su.mStartLine)
    Next

    For Each su As SrcUnit In Me.mSrcUnits
      newSU = False

      ' A fold line opens a new unit with that line as its start, and the enclosing unit is pushed
      ' so it can be resumed. Fold and endfold lines are not added as children. Example: A, ;FOLD
      ' X, B, ;ENDFOLD, C gives top-level A, unit X holding B, then C.
      If regStart.IsMatch(su.mStartLine) Then
        foldstack.Push(actSU)
        actSU = New SrcUnit(su.mStartLine)
        newSU = True
      End If

      ' An endfold with no open fold makes Pop fail on the empty stack, reported as a mismatch.
      If regEnd.IsMatch(su.mStartLine) Then
        Try
          endSU = CType(foldstack.Pop(), SrcUnit)
        Catch ex As Exception
          Throw New Exception(";ENDFOLD ohne ;FOLD")
        End Try

        actSU.mEndLine = su.mStartLine
        endSU.mSrcUnits.Add(actSU)
        actSU = endSU
        endSU = Nothing
        newSU = True
      End If

      If newSU = False Then
        actSU.mSrcUnits.Add(su)
      End If
    Next

    ' Folds still open at the end leave entries on the stack and abort the parse.
    If foldstack.Count = 0 Then
      Me.mSrcUnits = actSU.mSrcUnits
    Else
      Throw New Exception(SRFold)
    End If
  End Sub

  ''' <summary>
  ''' Rebuilds text without indentation; a unit with children but no end line shows a message box,
  ''' yet its lines are still returned.
  ''' </summary>
  Public Function GetLines() As ArrayList
    Dim lines As New ArrayList()

    lines.Add(Me.mStartLine)
    For Each su As SrcUnit In Me.mSrcUnits
      lines.AddRange(su.GetLines())
    Next
    If Me.mEndLine <> "" Then
      lines.Add(Me.mEndLine)
    ElseIf Me.mSrcUnits.Count > 0 Then
      MsgBox(SRNoBlock & CStr(Me.mSrcUnits.Count))
    End If
    Return lines
  End Function

  Public Function GetLines(ByVal aGap As Integer) As ArrayList
    ' Depth is raised before use, so a call with 0 writes the top level unindented and each deeper
    ' level adds three spaces up to depth 5. Deeper levels have no case and get no prefix. Lines
    ' are trimmed first.
    aGap += 1
    Dim lines As New ArrayList()
    Dim prefix As String = ""
    Select Case aGap
      Case 2
        prefix = "   "
      Case 3
        prefix = "      "
      Case 4
        prefix = "         "
      Case 5
        prefix = "            "
    End Select
    prefix = prefix & Me.mStartLine.Trim
    lines.Add(prefix)
    For Each su As SrcUnit In Me.mSrcUnits
      lines.AddRange(su.GetLines(aGap))
    Next
    prefix = ""
    If Me.mEndLine <> "" Then
      Select Case aGap
        Case 2
          prefix = "   "
        Case 3
          prefix = "      "
        Case 4
          prefix = "         "
        Case 5
          prefix = "            "
      End Select
      prefix = prefix & Me.mEndLine.Trim
      lines.Add(prefix)
    ElseIf Me.mSrcUnits.Count > 0 Then
      MsgBox(SRNoBlock & CStr(Me.mSrcUnits.Count))
    End If
    Return lines
  End Function

  ''' <summary>
  ''' Copies only the start and end line, the archive type and the child tree; the list fields are
  ''' not carried over.
  ''' </summary>
  Public Overrides Function copySrcUnit() As SrcUnitBase
    Dim su As New SrcUnit(Me.mStartLine)
    su.mEndLine = Me.mEndLine
    su.mArchivType = Me.mArchivType
    For Each item As SrcUnit In Me.mSrcUnits
      su.mSrcUnits.Add(item.copySrcUnit)
    Next
    Return su
  End Function

  ''' <summary>
  ''' Uses mStartLine as the output path and overwrites it, writing each top-level unit at depth 0.
  ''' </summary>
  Public Sub SaveMe()
    Dim tmp As New ArrayList
    Dim wStream As New StreamWriter(Me.mStartLine, False, Encoding.Default)

    For Each su As SrcUnit In mSrcUnits
      tmp.AddRange(su.GetLines(0))
    Next
    For Each s As Object In tmp
      wStream.WriteLine(s)
    Next
    wStream.Close()
  End Sub


End Class

Public Class SrcUnitTreeNode
  Inherits TreeNode

  Public mSrcUnit As SrcUnit

  Public Sub New(ByRef aSrcUnit As SrcUnit)
    mSrcUnit = aSrcUnit
    Me.Text = mSrcUnit.mStartLine
  End Sub

End Class
