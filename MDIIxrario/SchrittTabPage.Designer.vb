Partial Class SchrittTabPage

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'SchrittTabPage
        '
        Me.ResumeLayout(False)

    End Sub

End Class
