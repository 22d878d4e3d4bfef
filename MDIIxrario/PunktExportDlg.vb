''' <summary>
''' Asks for the decimal separator, the kind of process points and the robot name; the caller
''' stores the choice and copies the points.
''' </summary>
Public Class PunktExportDlg

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
