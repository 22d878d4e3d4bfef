Partial Class MainTabControl

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        Me.ShowToolTips = True
        Me.Size = New System.Drawing.Size(300, 100)
        Me.ResumeLayout(False)
    End Sub

End Class
