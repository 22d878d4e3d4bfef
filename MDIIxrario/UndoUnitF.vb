''' <summary>
''' Holds the three objects given to its constructor in public untyped fields, set together.
''' </summary>
Public Class UndoUnitF
    Public mHeader As Object
    Public mFolgeUnit As Object
    Public mDatUnit As Object
    Public Sub New(ByVal aHeader As Object, ByVal aFolgeUnit As Object, ByVal aDatUnit As Object)
        mHeader = aHeader
        mFolgeUnit = aFolgeUnit
        mDatUnit = aDatUnit
    End Sub

End Class
