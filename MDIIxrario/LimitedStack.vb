''' <summary>
''' A Stack that holds at most mLimit items. LimitedPush drops the oldest (bottom) item when the
''' stack is full, rebuilding it from ToArray, which lists the newest first, without that array's
''' last element. With a limit of zero, one item is still kept.
''' </summary>
Public Class LimitedStack
    Inherits System.Collections.Stack
    Private mLimit As Integer = 0
    Public Sub New(ByVal aLimit As Integer)
        mLimit = aLimit
    End Sub
    Public Sub LimitedPush(ByVal aItem As Object)
        If Me.Count < mLimit Then
            Me.Push(aItem)
        Else
            Dim aItems As Object() = Me.ToArray
            Dim i As Integer
            Me.Clear()  ' Leave out the oldest (last) entry that we want to discard.
            For i = aItems.Length - 2 To 0 Step -1
                Me.Push(aItems(i))
            Next i
            Me.Push(aItem)
        End If
    End Sub
End Class
