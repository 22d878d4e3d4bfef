Partial Class TriggerTabPage

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'TriggerTabPage
        '
        Me.ResumeLayout(False)

    End Sub

End Class
