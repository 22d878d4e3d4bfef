''' <summary>
''' Asks for the new number and comment of a program that the project tree duplicates or renames.
''' The caller fills the old name, the stem (LabelFilenameHeader), the number, the extension and
''' the comment, and reads TbFolgeNum and TbComment after OK.
''' </summary>
Public Class DuplicateDlg

    Public Sub New()
        InitializeComponent()
        Text = PTDuplicate.TrimEnd("."c)
        If mMDIParent.mSettings.English Then
            LabelOld.Text = "File"
            LabelNew.Text = "New name"
            LabelComment.Text = "Comment"
            Cancel_Button.Text = "Cancel"
        End If
    End Sub

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OK_Button.Click
        If Not NewFileDlg.checkNumber(TbFolgeNum, LabelFilenameHeader.Text) Then Return
        DialogResult = DialogResult.OK
        Close()
    End Sub

End Class
