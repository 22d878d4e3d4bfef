''' <summary>
''' Tree node of plain lines: mStartLine is the node's own line, and addSrcUnit appends children.
''' getAllText joins the tree depth-first with CR LF after each line. It omits a node whose start
''' line is exactly "/MN" but still emits that node's children. GetLines flattens the tree in the
''' same order and keeps every start line, "/MN" included. copySrcUnit copies recursively, carries
''' mArchivType and skips Nothing children. createSrcUnits does nothing.
''' </summary>
Public Class SrcUnitF
    Inherits SrcUnitBase

    Public Sub New(ByVal aLine As String)
        mStartLine = aLine
    End Sub

    Public Sub addSrcUnit(ByVal aSrcUnit As SrcUnitF)
        mSrcUnits.Add(aSrcUnit)
    End Sub

    Public Sub clearLines()
        mSrcUnits.Clear()
    End Sub

    Public Function getAllText() As String
        Dim res As String = ""

        If mStartLine <> "/MN" Then
            res = mStartLine & Chr(13) & Chr(10)
        End If

        For Each suf As SrcUnitF In mSrcUnits
            res &= suf.getAllText
        Next

        Return res
    End Function

    Public Function GetLines() As List(Of String)
        Dim myLines As New List(Of String)
        myLines.Add(mStartLine)

        For Each myUnit As SrcUnitF In mSrcUnits
            myLines.AddRange(myUnit.GetLines)
        Next

        Return myLines
    End Function

    Public Overrides Function copySrcUnit() As SrcUnitBase
        Dim newSrcUnit As New SrcUnitF(mStartLine)
        newSrcUnit.mArchivType = mArchivType


        For Each oneSrcUnit As SrcUnitF In mSrcUnits
            If Not oneSrcUnit Is Nothing Then
                newSrcUnit.mSrcUnits.Add(oneSrcUnit.copySrcUnit)
            End If
        Next

        Return newSrcUnit
    End Function

    Public Overrides Sub createSrcUnits()
    End Sub
End Class
