''' <summary>
''' Abstract node of a source tree: mStartLine and mEndLine bound a block, and mSrcUnits holds its
''' children. Subclasses decide how the children are built and how a node is deep-copied. makeFoldUp
''' rewrites a whole-word, case-insensitive "fold" or "endfold" to uppercase, so "; fold Init"
''' becomes "; FOLD Init". \b stops "fold" inside "endfold" from matching. When both words occur,
''' the result is the original row with only endfold replaced.
''' </summary>
Public MustInherit Class SrcUnitBase
    Public mStartLine As String
    Public mEndLine As String
    Public mTPVW_Version As String = ""
    Public mArchivType As Globals.ArchivTypes
    Public mSrcUnits As New List(Of SrcUnitBase)

    Public MustOverride Sub createSrcUnits()

    Public MustOverride Function copySrcUnit() As SrcUnitBase

    Public Function makeFoldUp(ByVal aRow As String) As String
        Dim result As String = ""
        Dim foldMatch As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(aRow, "\bfold\b", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Dim foldPos As Integer = If(foldMatch.Success, foldMatch.Index, -1)
        Dim hatGewandelt As Boolean = False

        If foldPos > -1 Then
            hatGewandelt = True
            result = aRow.Substring(0, foldPos) & "FOLD"
            result &= aRow.Substring(foldPos + 4)
        End If

        foldMatch = System.Text.RegularExpressions.Regex.Match(aRow, "\bendfold\b", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        foldPos = If(foldMatch.Success, foldMatch.Index, -1)
        If foldPos > -1 Then
            hatGewandelt = True
            result = aRow.Substring(0, foldPos) & "ENDFOLD"
            result &= aRow.Substring(foldPos + 7)
        End If

        If hatGewandelt Then
            Return result
        Else
            Return aRow
        End If

    End Function

End Class
