' Builds a tree of source lines grouped by ;FOLD and ;ENDFOLD markers, and flattens it back. The
' constructor that takes a file name loads each line as a flat child node. It then calls
' createSrcUnits, which uppercases fold keywords with makeFoldUp and nests the lines between
' markers using a stack of open containers. GetLines walks the tree depth-first back into lines,
' and getViewUnit finds a node by mViewRowNum.
Imports System.Text.RegularExpressions

Public Class SrcUnitKrc
    Inherits SrcUnitBase

    ''' <summary>
    ''' -1 means no row has been assigned; getViewUnit compares against this value.
    ''' </summary>
    Public mViewRowNum As Integer = -1
    Public mFileRowNum As Integer = -1
    Public mParas As New List(Of String)

    Public Sub New(ByVal aRow As String)
        mStartLine = aRow
        mEndLine = ""
    End Sub

    ''' <summary>
    ''' Open and read errors reach the caller, since neither step catches them.
    ''' </summary>
    Public Sub New(ByVal aRow As String, ByVal aFilename As String)
        mStartLine = aRow
        loadFileParts(aFilename)
        createSrcUnits()
    End Sub


    Private Sub loadFileParts(ByVal aFilename As String)
        Dim file As New System.IO.FileStream(aFilename, IO.FileMode.Open, IO.FileAccess.Read)
        Dim sr As New System.IO.StreamReader(file, System.Text.Encoding.Default)
        Dim row As String
        mSrcUnits.Clear()
        While sr.Peek <> -1
            row = sr.ReadLine()
            Dim newSUnit As New SrcUnitKrc(row)
            mSrcUnits.Add(newSUnit)
        End While
        sr.Close()
        file.Close()
    End Sub

    ''' <summary>
    ''' newSrcUnit is the open container, and the stack holds its parents. For example, the rows A,
    ''' ";FOLD x", B, ";ENDFOLD", C give the children A, then a node with start ";FOLD x", child B
    ''' and end ";ENDFOLD", then C. Matching is case-sensitive, which is why makeFoldUp runs first.
    ''' </summary>
    Public Overrides Sub createSrcUnits()
        Dim regFold As New Regex("^\s*;\s*FOLD")
        Dim regEndFold As New Regex("^\s*;\s*ENDFOLD")
        Dim srcUnitStack As New Stack
        Dim hatGefunden As Boolean = False
        Dim hSrcUnit As SrcUnitKrc = Nothing
        Dim newSrcUnit As New SrcUnitKrc(mStartLine)

        newSrcUnit.mEndLine = mEndLine
        For Each srcUnit As SrcUnitKrc In mSrcUnits
            srcUnit.mStartLine = makeFoldUp(srcUnit.mStartLine)
        Next

        For Each srcUnit As SrcUnitKrc In mSrcUnits
            hatGefunden = False

            If regFold.IsMatch(srcUnit.mStartLine) Then
                srcUnitStack.Push(newSrcUnit)
                newSrcUnit = New SrcUnitKrc(srcUnit.mStartLine)
                hatGefunden = True
            End If

            If regEndFold.IsMatch(srcUnit.mStartLine) Then
                Try
                    hSrcUnit = srcUnitStack.Pop
                Catch ex As Exception
                    ' An ENDFOLD with no open FOLD leaves the stack empty, so Pop fails.
                    Throw New Exception(";ENDFOLD ohne ;FOLD")
                End Try
                newSrcUnit.mEndLine = srcUnit.mStartLine
                hSrcUnit.mSrcUnits.Add(newSrcUnit)
                newSrcUnit = hSrcUnit
                hSrcUnit = Nothing
                hatGefunden = True
            End If

            If Not hatGefunden Then
                newSrcUnit.mSrcUnits.Add(srcUnit)
            End If
        Next

        ' A FOLD that is still open at the end throws. On success, only the temporary root's
        ' children replace mSrcUnits.
        If srcUnitStack.Count = 0 Then
            mSrcUnits = newSrcUnit.mSrcUnits
        Else
            Throw New Exception(MyLocals.SRFold)
        End If
    End Sub

    ''' <summary>
    ''' A node with children but no end line shows a message with the child count and still returns
    ''' its lines.
    ''' </summary>
    Public Function GetLines() As ArrayList
        Dim myLines As New ArrayList
        myLines.Add(Me.mStartLine)
        For Each myUnit As SrcUnitKrc In Me.mSrcUnits
            myLines.AddRange(myUnit.GetLines)
        Next

        If Not Me.mEndLine = "" Then
            myLines.Add(Me.mEndLine)
        ElseIf mSrcUnits.Count > 0 Then
            MsgBox(MyLocals.SRNoBlock & mSrcUnits.Count)
        End If
        Return myLines
    End Function

    ''' <summary>
    ''' aGap is raised first, so a call with 1 indents this node by 3 spaces and its children,
    ''' called with 2, by 6. Levels outside 2 to 5 get no indent.
    ''' </summary>
    Public Function GetLines(ByVal aGap As Integer) As ArrayList
        aGap += 1

        Dim myLines As New ArrayList
        Dim sGap As String = ""
        Select Case aGap
            Case 2
                sGap = "   "
            Case 3
                sGap = "      "
            Case 4
                sGap = "         "
            Case 5
                sGap = "            "
        End Select
        sGap += Me.mStartLine.Trim

        myLines.Add(sGap)
        For Each myUnit As SrcUnitKrc In Me.mSrcUnits
            myLines.AddRange(myUnit.GetLines(aGap))
        Next

        sGap = ""
        If Not Me.mEndLine = "" Then
            Select Case aGap
                Case 2
                    sGap = "   "
                Case 3
                    sGap = "      "
                Case 4
                    sGap = "         "
                Case 5
                    sGap = "            "
            End Select
            sGap += Me.mEndLine.Trim

            myLines.Add(sGap)
        ElseIf mSrcUnits.Count > 0 Then
            MsgBox(MyLocals.SRNoBlock & mSrcUnits.Count)
        End If

        Return myLines
    End Function

    ''' <summary>
    ''' Copies only the start line, end line and children; mViewRowNum, mParas and mArchivType keep
    ''' their defaults.
    ''' </summary>
    Public Overrides Function copySrcUnit() As SrcUnitBase
        Dim newSrcUnit As New SrcUnitKrc(mStartLine)
        newSrcUnit.mEndLine = mEndLine

        For Each oneSrcUnit As SrcUnitKrc In mSrcUnits
            newSrcUnit.mSrcUnits.Add(oneSrcUnit.copySrcUnit)
        Next

        Return newSrcUnit
    End Function

    ''' <summary>
    ''' srcUnit must be Nothing on entry. Once a node is found, the TypeOf test makes every later
    ''' call do nothing, so the first match in depth-first order wins.
    ''' </summary>
    Public Sub getViewUnit(ByVal aRowNum As Integer, ByRef srcUnit As SrcUnitKrc)
        If Not TypeOf srcUnit Is SrcUnitKrc Then
            If aRowNum = mViewRowNum Then
                srcUnit = Me
            Else
                For Each su As SrcUnitKrc In mSrcUnits
                    su.getViewUnit(aRowNum, srcUnit)
                Next
            End If
        End If
    End Sub

End Class
