Partial Class MyTextBox
    Inherits TextBox

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        'MyTextBox
        Me.ResumeLayout(False)

    End Sub

End Class
