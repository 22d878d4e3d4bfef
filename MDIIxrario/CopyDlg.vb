''' <summary>
''' Confirmation dialog for copying motion points, jumps, labels and comments, with a check box for
''' including coordinates; when the English setting is on, its texts are replaced with English ones,
''' and Continue closes it with OK.
''' </summary>
Public Class CopyDlg

    Public Sub New()

        InitializeComponent()
        If mMDIParent.mSettings.English Then
            Label1.Text = "Copy Mov- points, jumps, labels, comments." & vbCrLf & "Movements are copied completely with their Sps-lines"
            Label2.Text = "Mov and Sps-lines are pasted to the target after text cursor without coordinates "
            CbCoordinates.Text = "Copy with coordinates"
            OK_Button.Text = "Continue"
        End If
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
