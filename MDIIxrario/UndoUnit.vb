''' <summary>
''' One undo step of a VKRC program: copies of the program's and its dat file's unit trees.
''' </summary>
Public Class UndoUnit
    Public mFolgeUnit As SrcUnit
    Public mDatUnit As SrcUnit

    Public Sub New(ByVal aFolgeUnit As SrcUnit, ByVal aDatUnit As SrcUnit)
        mFolgeUnit = aFolgeUnit
        mDatUnit = aDatUnit
    End Sub
End Class
