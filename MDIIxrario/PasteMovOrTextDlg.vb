''' <summary>
''' Asked when the clipboard holds both copied units and text: Yes pastes the units, No the text,
''' Cancel nothing. The buttons set the DialogResult that the paste commands test.
''' </summary>
Public Class PasteMovOrTextDlg

    Public Sub New()
        InitializeComponent()
        Label1.Text = MyLocals.FTBClipMovTxt
        Me.Text = MyLocals.EBEinfuegen
        If mMDIParent.mSettings.English Then
            Yes_Button.Text = "Yes"
            No_Button.Text = "No"
            Cancel_Button.Text = "Cancel"
        End If
    End Sub

End Class
