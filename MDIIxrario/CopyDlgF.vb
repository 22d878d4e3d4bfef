''' <summary>
''' The copy dialog of the Fanuc editor: CopyDlg's list of the copied lines and its CbCoordinates
''' box, which the caller reads after the dialog closes.
''' </summary>
Public Class CopyDlgF
    Inherits CopyDlg

End Class
