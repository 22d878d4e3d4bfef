''' <summary>
''' Asked when every pasted line is a "--...--" comment: Yes pastes them as movement comments, No as
''' text, Cancel nothing.
''' </summary>
Public Class PasteCommentdlg
    Inherits PasteMovOrTextDlg

    Public Sub New()
        Label1.Text = MyLocals.FTBPasteComment
    End Sub

End Class
