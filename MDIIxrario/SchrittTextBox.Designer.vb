Partial Class SchrittTextBox

	Private Sub InitializeComponent()
		SuspendLayout()
		'
		'SchrittTextBox
		'
		ResumeLayout(False)
	End Sub
End Class
