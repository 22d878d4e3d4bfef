Partial Class MakroTabPage

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        'MakroTabPage
        Me.ResumeLayout(False)

    End Sub

End Class
