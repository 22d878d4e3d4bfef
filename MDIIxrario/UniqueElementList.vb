''' <summary>
''' ArrayList that skips duplicate strings but throws when a SprungLabel's number already exists.
''' </summary>
Public Class UniqueElementList
    Inherits ArrayList

    Public Sub New()
    End Sub

    Public Sub AddUnique(ByVal aElement As String)

        Dim ele As String
        ' Linear scan by string equality, so each add costs time proportional to list length.
        For Each ele In Me
            If aElement = ele Then Exit Sub
        Next
        Add(aElement)
    End Sub
    Public Sub AddUnique(ByVal aElement As SprungLabel)

        Dim ele As SprungLabel
        For Each ele In Me
            If aElement.number = ele.number Then Throw New Exception("Label schon vorhanden")
        Next
        Add(aElement)
    End Sub
End Class
