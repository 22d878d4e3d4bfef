''' <summary>
''' Asks for the range of movements to reverse. The callers convert TbVon and TbBis to numbers after
''' OK and reject a range whose bis is not above von themselves.
''' </summary>
Public Class UmdrehDlg

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim lValue As Integer
        If Not Integer.TryParse(TbVon.Text, lValue) Then
            MsgBox("Ungültiger Zahlenwert für von")
        ElseIf Not Integer.TryParse(TbBis.Text, lValue) Then
            MsgBox("Ungültiger Zahlenwert für bis")
        Else
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

End Class
