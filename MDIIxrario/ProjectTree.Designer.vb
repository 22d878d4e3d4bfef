Partial Public Class ProjectTree
    Inherits BaseProjectTree

    ''' <summary>
    ''' Required method for Designer support - do not modify
    ''' the contents of this method with the code editor.
    ''' </summary>
    Private Sub InitializeComponent()
        '
        'ProjectTree
        '
        Me.SuspendLayout()
        Me.LineColor = System.Drawing.Color.Black
        Me.Size = New System.Drawing.Size(80, 97)
        Me.ResumeLayout(False)

    End Sub
End Class
