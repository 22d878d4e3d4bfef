''' <summary>
''' Shows the program's name, version, copyright and maker as the assembly declares them. Used
''' modeless through the default instance, so OK only closes it.
''' </summary>
Public Class AboutBox1

    Private Sub AboutBox1_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim lTitle As String = My.Application.Info.Title
        If lTitle = "" Then lTitle = My.Application.Info.AssemblyName
        Text = "Info " & lTitle
        LabelProductName.Text = lTitle
        LabelVersion.Text = "Version " & My.Application.Info.Version.ToString
        LabelCopyright.Text = My.Application.Info.Copyright
        LabelCompanyName.Text = My.Application.Info.CompanyName
    End Sub

    Private Sub OKButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OKButton.Click
        Close()
    End Sub

End Class
