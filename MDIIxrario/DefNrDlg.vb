''' <summary>
''' Asks for another program number when an imported program would overwrite one of the archive.
''' The caller reads TextBox1 after OK and tries again with it.
''' </summary>
Public Class DefNrDlg

    Public Sub New()
        InitializeComponent()
        Text = MBTPNum
        Label1.Text = PTFileExists1 & vbCrLf & MBTPNum & ":"
        If mMDIParent.mSettings.English Then Cancel_Button.Text = "Cancel"
    End Sub

    ''' <summary>
    ''' An empty number would make the caller take the clashing number again.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OK_Button.Click
        If Not NewFileDlg.checkNumber(TextBox1, "") Then Return
        DialogResult = DialogResult.OK
        Close()
    End Sub

End Class
