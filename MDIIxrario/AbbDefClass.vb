''' <summary>
''' Bundles a text, group, page number and comment, all public fields set through the constructor.
''' </summary>
Public Class AbbDefClass
    Public mText As String
    Public mGroup As String
    Public mPage As Integer
    Public mComment As String

    ''' <summary>
    ''' Stores each argument as given, with no checks or defaults.
    ''' </summary>
    Public Sub New(aText As String, aGroup As String, aPage As Integer, aComment As String)
        mText = aText
        mGroup = aGroup
        mPage = aPage
        mComment = aComment
    End Sub

End Class
