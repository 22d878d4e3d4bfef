Partial Class CommonTextBox
    Inherits PrinterClass

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'CommonTextBox
        '
        Me.ResumeLayout(False)

    End Sub
End Class
