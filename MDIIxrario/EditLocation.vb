''' <summary>
''' A place in an editor for back/forward navigation: file, scroll position and caret.
''' </summary>
Public Class EditLocation
    Public mFilename As String
    Public mScrollPos As UInt32
    Public mSelection As Integer

    Public Sub New(ByVal aFilename As String, ByVal aScrollPos As UInt32, ByVal aSelection As Integer)
        mFilename = aFilename
        mScrollPos = aScrollPos
        mSelection = aSelection
    End Sub
End Class
