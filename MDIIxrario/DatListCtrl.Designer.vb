Partial Class DatListCtrl
    Inherits BaseListView

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'DatListCtrl
        '
        Me.ResumeLayout(False)
    End Sub

End Class
