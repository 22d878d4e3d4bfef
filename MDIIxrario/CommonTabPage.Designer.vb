Partial Class CommonTabPage
    Inherits BaseTabPage

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'CommonTabPage
        '
        Me.ResumeLayout(False)

    End Sub
End Class
