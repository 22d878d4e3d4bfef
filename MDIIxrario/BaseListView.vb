' Abstract list view base that holds a DatFile and a dirty flag for subclasses, which must supply
' view updates and item selection by two string keys.
Option Explicit On
Option Strict On
Public MustInherit Class BaseListView
    Inherits ListView
    Public mDatFile As DatFile
    Public mIsDirty As Boolean = False

    Public MustOverride Sub updateView()
    Public MustOverride Sub updateAll()
    Public MustOverride Sub selectItem(ByVal point1 As String, _
                                       ByVal point2 As String)
    ''' <summary>
    ''' Marks every item currently in the list as selected.
    ''' </summary>
    Public Sub selectAll()
        For i As Integer = 0 To Items.Count - 1
            Items(i).Selected = True
        Next
    End Sub

End Class
