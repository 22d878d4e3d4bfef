''' <summary>
''' TreeNode that keeps a separate path string in mPath beside its displayed name.
''' </summary>
Public Class StructTreeNode
    Inherits TreeNode
    Public mPath As String

    Public Sub New(ByVal aPath As String, ByVal aName As String, ByVal aImageIndex As Integer, ByVal aSelImageIndex As Integer)
        MyBase.new(aName, aImageIndex, aSelImageIndex)
        mPath = aPath
    End Sub

End Class
