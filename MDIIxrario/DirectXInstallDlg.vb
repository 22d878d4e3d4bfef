''' <summary>
''' Dialog warning that DirectX is needed, switching to English texts when the main window's
''' settings request it and opening a download page from its link.
''' </summary>
Public Class DirectXInstallDlg

    Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Code nach InitializeComponent hinzugefügt.
        If mMDIParent.mSettings.English Then
            ' Only the English setting replaces the designer's texts; otherwise the texts from
            ' InitializeComponent stay.
            CheckBox1.Text = "Don't show again"
            Label1.Text = "Ixrario Visual needs Microsoft DirectX" & _
            vbNewLine + "If Ixrario Visual doesn't run you will find the installation-files here:"
        End If

    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub


    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        LinkLabel1.LinkVisited = True
        ' Navigate to a URL.
        Try
            ' Any exception from starting the default handler, such as no browser being
            ' registered, is swallowed so the dialog stays usable.
            System.Diagnostics.Process.Start("http://www.microsoft.com/download/en/details.aspx?id=8109")
        Catch ex As Exception
            ' No Webbrowser defined
        End Try
    End Sub
End Class
