Partial Class FolgeTextBox

    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FolgeTextBox))
        Me.SuspendLayout()
        '
        'FolgeTextBox
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.BackgroundImage = Nothing
        Me.ForeColor = System.Drawing.SystemColors.WindowText
        Me.HideSelection = False
        Me.TabStop = False
        Me.ResumeLayout(False)

    End Sub

End Class
